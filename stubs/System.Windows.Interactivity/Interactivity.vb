' Stand-in for System.Windows.Interactivity (the Blend behaviors library), which is not served
' here: behaviors, and the Interaction.Behaviors attached collection that attaches them to an
' element, so <i:Interaction.Behaviors><local:X/></i:Interaction.Behaviors> works in XAML.
Imports System.Collections.ObjectModel

Namespace System.Windows.Interactivity
    ''' <summary>
    ''' A piece of reusable element logic. It serves one element at a time, which must be of the
    ''' behavior's associated type; OnAttached runs once AssociatedObject is set and OnDetaching
    ''' just before it is cleared.
    ''' </summary>
    Public MustInherit Class Behavior
        Inherits DependencyObject

        Private ReadOnly _associatedType As Type
        Private _associatedObject As DependencyObject

        Friend Sub New(associatedType As Type)
            _associatedType = associatedType
        End Sub

        Protected ReadOnly Property AssociatedObject As DependencyObject
            Get
                Return _associatedObject
            End Get
        End Property

        Public Sub Attach(dependencyObject As DependencyObject)
            If dependencyObject Is _associatedObject Then Return
            If _associatedObject IsNot Nothing Then
                Throw New InvalidOperationException("The behavior is already attached to another element.")
            End If
            If dependencyObject IsNot Nothing AndAlso Not _associatedType.IsInstanceOfType(dependencyObject) Then
                Throw New InvalidOperationException("The behavior attaches only to a " & _associatedType.Name & ".")
            End If
            _associatedObject = dependencyObject
            If dependencyObject IsNot Nothing Then OnAttached()
        End Sub

        Public Sub Detach()
            If _associatedObject Is Nothing Then Return
            OnDetaching()
            _associatedObject = Nothing
        End Sub

        Protected Overridable Sub OnAttached()
        End Sub

        Protected Overridable Sub OnDetaching()
        End Sub
    End Class

    ''' <summary>A behavior for elements of type T.</summary>
    Public MustInherit Class Behavior(Of T As DependencyObject)
        Inherits Behavior

        Protected Sub New()
            MyBase.New(GetType(T))
        End Sub

        Protected Shadows ReadOnly Property AssociatedObject As T
            Get
                Return DirectCast(MyBase.AssociatedObject, T)
            End Get
        End Property
    End Class

    ''' <summary>The behaviors of one element: each is attached to it when added and detached when removed.</summary>
    Public NotInheritable Class BehaviorCollection
        Inherits Collection(Of Behavior)

        Private ReadOnly _owner As DependencyObject

        Friend Sub New(owner As DependencyObject)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Behavior)
            item.Attach(_owner)
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As Behavior)
            Dim old = Me(index)
            If old IsNot item Then
                old.Detach()
                item.Attach(_owner)
            End If
            MyBase.SetItem(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Detach()
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each attached In Me
                attached.Detach()
            Next
            MyBase.ClearItems()
        End Sub
    End Class

    Public NotInheritable Class Interaction
        ''' <summary>
        ''' Registered under another name than "Behaviors" so that XAML does not read the (empty)
        ''' value directly but goes through GetBehaviors, which makes the collection on first use.
        ''' </summary>
        Public Shared ReadOnly BehaviorsProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("ShadowBehaviors", GetType(BehaviorCollection), GetType(Interaction))

        Public Shared Function GetBehaviors(obj As DependencyObject) As BehaviorCollection
            Dim behaviors = CType(obj.GetValue(BehaviorsProperty), BehaviorCollection)
            If behaviors Is Nothing Then
                behaviors = New BehaviorCollection(obj)
                obj.SetValue(BehaviorsProperty, behaviors)
            End If
            Return behaviors
        End Function
    End Class
End Namespace
