''' <summary>
''' A button whose icon is a geometry path, sized by IconWidth and IconHeight. The three dependency
''' properties hold the values for binding and styling, and each change callback copies the new
''' value straight onto the Path1 element, so that element changes only when a property is set.
''' </summary>
Public NotInheritable Class PathButton

    ''' <summary>
    ''' Registered with only a change callback, so the default is Nothing and Path1 keeps its own
    ''' Data until a value is set.
    ''' </summary>
    Public Shared ReadOnly DataProperty As DependencyProperty =
        DependencyProperty.Register("Data", GetType(System.Windows.Media.Geometry), GetType(PathButton),
                                    New PropertyMetadata(AddressOf OnDataChanged))

    ''' <summary>
    ''' The default is 0.0 and raises no callback, so Path1 keeps its own width until IconWidth is
    ''' set.
    ''' </summary>
    Public Shared ReadOnly IconWidthProperty As DependencyProperty =
        DependencyProperty.Register("IconWidth", GetType(Double), GetType(PathButton),
                                    New PropertyMetadata(AddressOf OnIconWidthChanged))

    Public Shared ReadOnly IconHeightProperty As DependencyProperty =
        DependencyProperty.Register("IconHeight", GetType(Double), GetType(PathButton),
                                    New PropertyMetadata(AddressOf OnIconHeightChanged))

    Private Shared Sub OnIconHeightChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        DirectCast(d, PathButton).Path1.Height = e.NewValue
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Shared Sub OnIconWidthChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        DirectCast(d, PathButton).Path1.Width = e.NewValue
    End Sub

    Private Shared Sub OnDataChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' A Nothing value clears the icon.
        DirectCast(d, PathButton).Path1.Data = e.NewValue
    End Sub

    Public Property Data As System.Windows.Media.Geometry
        Get
            Return GetValue(DataProperty)
        End Get
        Set(value As System.Windows.Media.Geometry)
            SetValue(DataProperty, value)
        End Set
    End Property

    Public Property IconWidth As Double
        Get
            Return DirectCast(GetValue(IconWidthProperty), Double)
        End Get
        Set(value As Double)
            SetValue(IconWidthProperty, value)
        End Set
    End Property

    Public Property IconHeight As Double
        Get
            Return DirectCast(GetValue(IconHeightProperty), Double)
        End Get
        Set(value As Double)
            SetValue(IconHeightProperty, value)
        End Set
    End Property
End Class
