' Button with a popup flag and a pin flag that a template can bind to, which looks up its default
' style by its own type. Clicking it, or hovering while IsShowPopupOnMouseOver is True, sets
' IsPopupOpened and closes the popups of sibling CustomButtons in the same visual parent unless
' they are pinned. Buttons form a chain through ParentCustomButton. Pinning a button pins its
' parent, and so on up the chain. Unpinning a button raises IsPinnedChanged, which unpins each
' button whose ParentCustomButton it is, and so on down the chain. Unpinning also closes the
' button's popup.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media

Public Class CustomButton
    Inherits Button
    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(CustomButton), New FrameworkPropertyMetadata(GetType(CustomButton)))
    End Sub
    Sub New()
        ' Each instance gets its own list, so OpenPopupAndCloseSiblings opens the popup unless
        ' PopupContent is later set to Nothing.
        Me.PopupContent = New List(Of FrameworkElement)
    End Sub


    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(CustomButton))
    Public Shared ReadOnly IconProperty As DependencyProperty = DependencyProperty.Register("Icon", GetType(ImageSource), GetType(CustomButton))
    Public Shared ReadOnly PopupContentProperty As DependencyProperty = DependencyProperty.Register("PopupContent", GetType(List(Of FrameworkElement)), GetType(CustomButton))
    Public Shared ReadOnly PlacementProperty As DependencyProperty = DependencyProperty.Register("Placement", GetType(Primitives.PlacementMode), GetType(CustomButton), New PropertyMetadata(Primitives.PlacementMode.Right))

    Public Shared ReadOnly IsPopupOpenedProperty As DependencyProperty = DependencyProperty.Register("IsPopupOpened", GetType(Boolean), GetType(CustomButton), New PropertyMetadata(False))
    Public Shared ReadOnly IsShowPopupOnMouseOverProperty As DependencyProperty = DependencyProperty.Register("IsShowPopupOnMouseOver", GetType(Boolean), GetType(CustomButton), New PropertyMetadata(True))

    Public Shared ReadOnly IsShowPinProperty As DependencyProperty = DependencyProperty.Register("IsShowPin", GetType(Boolean), GetType(CustomButton), New PropertyMetadata(False))
    Public Shared ReadOnly IsPinnedProperty As DependencyProperty = DependencyProperty.Register("IsPinned", GetType(Boolean), GetType(CustomButton), New PropertyMetadata(False, AddressOf OnIsPinnedChanged))


    Public Event IsPinnedChanged As Action(Of Object, Boolean)

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
    End Sub



    Public Property Text As String
        Get
            Return GetValue(TextProperty)
        End Get
        Set(v As String)
            SetValue(TextProperty, v)
        End Set
    End Property

    Public Property Icon As ImageSource
        Get
            Return GetValue(IconProperty)
        End Get
        Set(v As ImageSource)
            SetValue(IconProperty, v)
        End Set
    End Property

    Public Property PopupContent As List(Of FrameworkElement)
        Get
            Return GetValue(PopupContentProperty)
        End Get
        Set(v As List(Of FrameworkElement))
            SetValue(PopupContentProperty, v)
        End Set
    End Property

    Public Property Placement As Primitives.PlacementMode
        Get
            Return GetValue(PlacementProperty)
        End Get
        Set(v As Primitives.PlacementMode)
            SetValue(PlacementProperty, v)
        End Set
    End Property

    Public Property IsPopupOpened As Boolean
        Get
            Return GetValue(IsPopupOpenedProperty)
        End Get
        Set(v As Boolean)
            ' Closing an open popup also unpins the button, which in turn unpins the buttons
            ' chained below it. This step runs only through this wrapper; a binding or a direct
            ' SetValue on IsPopupOpenedProperty skips it.
            If v = False AndAlso Me.IsPinned Then
                Me.IsPinned = False
            End If
            SetValue(IsPopupOpenedProperty, v)
        End Set
    End Property

    Public Property IsShowPopupOnMouseOver As Boolean
        Get
            Return GetValue(IsShowPopupOnMouseOverProperty)
        End Get
        Set(v As Boolean)
            SetValue(IsShowPopupOnMouseOverProperty, v)
        End Set
    End Property

    Public Property IsShowPin As Boolean
        Get
            Return GetValue(IsShowPinProperty)
        End Get
        Set(v As Boolean)
            SetValue(IsShowPinProperty, v)
        End Set
    End Property

    Public Property IsPinned As Boolean
        Get
            Return GetValue(IsPinnedProperty)
        End Get
        Set(v As Boolean)
            SetValue(IsPinnedProperty, v)
        End Set
    End Property
    Private Sub OpenPopupAndCloseSiblings()
        If Me.PopupContent IsNot Nothing Then
            Me.IsPopupOpened = True
        End If
        ' Siblings are the visual children of this button's visual parent. The check below matches
        ' the exact type, so subclasses of CustomButton are left open.
        Dim parentPanel = VisualTreeHelper.GetParent(Me)
        Dim count = VisualTreeHelper.GetChildrenCount(parentPanel)
        For i As Integer = 0 To count - 1
            Dim child = VisualTreeHelper.GetChild(parentPanel, i)
            If child.GetType.Equals(GetType(CustomButton)) Then
                Dim btn = CType(child, CustomButton)
                ' Pinned siblings keep their popups, so several popups can stay open at once.
                If btn IsNot Me AndAlso btn.IsPinned = False Then
                    btn.IsPopupOpened = False
                End If
            End If
        Next
    End Sub

    Private _parentCustomButton As CustomButton
    Public Property ParentCustomButton As CustomButton
        Get
            Return _parentCustomButton
        End Get
        Set(v As CustomButton)
            ' The handler is moved from the old parent to the new one, so the button stops
            ' listening to a parent it has been moved away from.
            If _parentCustomButton IsNot Nothing Then
                RemoveHandler _parentCustomButton.IsPinnedChanged, AddressOf OnChildButtonIsPinnedChanged
            End If
            _parentCustomButton = v
            If _parentCustomButton IsNot Nothing Then
                AddHandler _parentCustomButton.IsPinnedChanged, AddressOf OnChildButtonIsPinnedChanged
            End If
        End Set
    End Property
    Private Sub OnChildButtonIsPinnedChanged(ByVal sender As Object, ByVal value As Boolean)
        ' Called when the parent reports its pin state. Only an unpin is passed down, and it
        ' reaches this button's own listeners through OnIsPinnedChanged.
        If value = False AndAlso Me.IsPinned Then
            Me.IsPinned = False
        End If
    End Sub
    Public Sub RaiseIsPinnedChanged()
        RaiseEvent IsPinnedChanged(Me, Me.IsPinned)
    End Sub

    Protected Overrides Sub OnClick()
        ' The base call raises Click before the popup opens.
        MyBase.OnClick()
        OpenPopupAndCloseSiblings()
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal e As MouseEventArgs)
        MyBase.OnMouseEnter(e)
        If Me.IsShowPopupOnMouseOver Then
            OpenPopupAndCloseSiblings()
        End If
    End Sub
    Private Shared Sub OnIsPinnedChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim btn As CustomButton = d
        ' Listeners hear of every change of value, whether to True or to False.
        If e.OldValue <> e.NewValue Then
            btn.RaiseIsPinnedChanged()
        End If


        ' Pinning walks up the chain: with C's parent B and B's parent A, pinning C sets
        ' B.IsPinned, and B's callback then sets A.IsPinned.
        If e.NewValue = True AndAlso btn.ParentCustomButton IsNot Nothing Then
            btn.ParentCustomButton.IsPinned = True
        End If
        ' On an unpin the popup is closed. IsPinned is already False here, so the IsPopupOpened
        ' setter does not unpin again.
        If e.OldValue = True AndAlso e.NewValue = False Then
            btn.IsPopupOpened = False
        End If
    End Sub
End Class
