' Stand-in for the FirstFloor.ModernUI library (ModernUI.WPF), which is not served here.
' Only the members the program calls, written from their callers.
Imports System.ComponentModel
Imports System.Windows.Input

<Assembly: Markup.XmlnsDefinition("http://firstfloorsoftware.com/ModernUI", "FirstFloor.ModernUI.Presentation")>
<Assembly: Markup.XmlnsDefinition("http://firstfloorsoftware.com/ModernUI", "FirstFloor.ModernUI.Windows")>
<Assembly: Markup.XmlnsDefinition("http://firstfloorsoftware.com/ModernUI", "FirstFloor.ModernUI.Windows.Controls")>
<Assembly: Markup.XmlnsDefinition("http://firstfloorsoftware.com/ModernUI", "FirstFloor.ModernUI.Windows.Converters")>
<Assembly: Markup.XmlnsDefinition("http://firstfloorsoftware.com/ModernUI", "FirstFloor.ModernUI.Windows.Navigation")>

Namespace FirstFloor.ModernUI
    Public NotInheritable Class ModernUIHelper
        Private Shared ReadOnly Probe As New DependencyObject

        ''' <summary>True while a designer, not the running program, hosts the control.</summary>
        Public Shared ReadOnly Property IsInDesignMode As Boolean
            Get
                Return DesignerProperties.GetIsInDesignMode(Probe)
            End Get
        End Property
    End Class
End Namespace

Namespace FirstFloor.ModernUI.Presentation
    ''' <summary>Base class of the bindable models: raises PropertyChanged by name.</summary>
    Public MustInherit Class NotifyPropertyChanged
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Overridable Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>An ICommand that runs a delegate.</summary>
    Public Class RelayCommand
        Implements ICommand

        Private ReadOnly _execute As Action(Of Object)
        Private ReadOnly _canExecute As Func(Of Object, Boolean)

        Public Sub New(execute As Action(Of Object), Optional canExecute As Func(Of Object, Boolean) = Nothing)
            If execute Is Nothing Then Throw New ArgumentNullException(NameOf(execute))
            _execute = execute
            _canExecute = canExecute
        End Sub

        ''' <summary>
        ''' CanExecute is asked again only when WPF raises RequerySuggested. The library's command
        ''' also has OnCanExecuteChanged to force a requery, which this stub lacks.
        ''' </summary>
        Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
            AddHandler(value As EventHandler)
                AddHandler CommandManager.RequerySuggested, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                RemoveHandler CommandManager.RequerySuggested, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
            End RaiseEvent
        End Event

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            Return _canExecute Is Nothing OrElse _canExecute(parameter)
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            _execute(parameter)
        End Sub
    End Class

    ''' <summary>Swaps the theme dictionary in the application's resources.</summary>
    Public Class AppearanceManager
        ''' <summary>
        ''' Unlike the library's manager, this one raises no PropertyChanged and has no accent color
        ''' or font size.
        ''' </summary>
        Public Shared ReadOnly Property Current As New AppearanceManager

        Private _themeSource As Uri
        Private _themeDictionary As ResourceDictionary

        Public Property ThemeSource As Uri
            Get
                Return _themeSource
            End Get
            Set(value As Uri)
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                Dim dictionaries = Application.Current.Resources.MergedDictionaries
                Dim theme As New ResourceDictionary With {.Source = value}
                If _themeDictionary IsNot Nothing Then dictionaries.Remove(_themeDictionary)
                dictionaries.Add(theme)
                _themeDictionary = theme
                _themeSource = value
            End Set
        End Property
    End Class
End Namespace
