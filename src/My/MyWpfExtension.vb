' Provides the My shortcuts for a WPF project. Application casts the running WPF application to
' this project's Application type. Computer, User, Log and Windows each return whatever their
' module-level provider's GetInstance gives back. Windows leads to MyWindows, which keeps one
' window per type in a field and exposes it through a property per window. Every window getter
' goes through Create__Instance__, which builds the window only when the field is Nothing and
' blocks re-entry from that window's own constructor. Every setter accepts only Nothing and clears
' the field through Dispose__Instance__, so the next read builds a fresh window.
Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF projects.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' The four providers are ReadOnly fields, so each property below always reads through the
        ''' same provider object and never builds its value directly.
        ''' </summary>
        Private ReadOnly s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private ReadOnly s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private ReadOnly s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private ReadOnly s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)
        ''' <summary>
        ''' Returns information about the current application.
        ''' </summary>
        Friend ReadOnly Property Application() As Application
            Get
                ' CType on Nothing yields Nothing, so this returns Nothing when
                ' Application.Current is Nothing. If the running application is not of this
                ' project's Application class, the cast throws InvalidCastException.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property
        ''' <summary>
        ''' Returns information about the host computer.
        ''' </summary>
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns information for the current user.
        ''' </summary>
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns the application log object.
        ''' </summary>
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Provides access to WPF windows added to this project.
        ''' </summary>
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' DebuggerHidden keeps the debugger from stepping into this accessor. Every window
                ' property below reads and writes fields on the MyWindows object returned here.
                Return s_Windows.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' EditorBrowsable Never hides the class from IntelliSense. The Object members it
        ''' re-declares carry the same attribute and delegate to the base class, except GetType.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows

            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function

            ''' <summary>
            ''' ThreadStatic gives each thread its own table, and it starts as Nothing on every
            ''' thread, which is why it is built lazily below. A window type under construction on
            ''' one thread therefore does not block the same type on another thread.
            ''' </summary>
            <Global.System.ThreadStatic()> _
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable

            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal instance As T) As T
                If instance Is Nothing Then
                    ' If T's constructor reads its own My.Windows property, the field is still
                    ' Nothing because the assignment happens only after New T() returns. That
                    ' second call lands here with the key present, so it throws instead of
                    ' recursing without end. A constructor that reads a different window type uses
                    ' a different key, so that read is allowed.
                    If (s_WindowBeingCreated IsNot Nothing) Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable()
                    End If
                    ' The ContainsKey check above rules out a duplicate key, so Hashtable.Add
                    ' cannot throw here. Only the key matters, which is why the value stored is
                    ' Nothing.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T()
                    Finally
                        ' Finally removes the key even when T's constructor throws, so a later
                        ' read of the same property can try again instead of failing with the
                        ' re-entry error.
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return instance
                End If
            End Function

            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                instance = Nothing
            End Sub

            ''' <summary>
            ''' The field is Public but hidden from IntelliSense. Reading it directly shows whether
            ''' a window exists without triggering creation, unlike the property getter.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ConfirmExitDialog As ConfirmExitDialog

            Public Property ConfirmExitDialog() As ConfirmExitDialog
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' The result is written back to the field, so only the first read, or the
                    ' first read after a reset, constructs a window. Later reads get the same
                    ' object.
                    Me.m_ConfirmExitDialog = Create__Instance__(Of ConfirmExitDialog)(Me.m_ConfirmExitDialog)
                    Return Me.m_ConfirmExitDialog
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As ConfirmExitDialog)
                    ' Assigning the current value is a no-op. This covers setting Nothing when no
                    ' window exists yet.
                    If value Is Me.m_ConfirmExitDialog Then Return
                    ' Any other non-Nothing value throws, so callers cannot replace the stored
                    ' window; they can only clear it.
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    ' Clearing the field means the next read of ConfirmExitDialog builds a new
                    ' instance.
                    Me.Dispose__Instance__(Of ConfirmExitDialog)(Me.m_ConfirmExitDialog)
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_DownloadControl As DownloadControl

            Public Property DownloadControl() As DownloadControl
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Same create-on-first-read pattern, keyed by DownloadControl in the re-entry
                    ' table.
                    Me.m_DownloadControl = Create__Instance__(Of DownloadControl)(Me.m_DownloadControl)
                    Return Me.m_DownloadControl
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As DownloadControl)
                    If value Is Me.m_DownloadControl Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of DownloadControl)(Me.m_DownloadControl)
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_FloatDialogWindow As FloatDialogWindow

            Public Property FloatDialogWindow() As FloatDialogWindow
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Same pattern; FloatDialogWindow gets its own key, so it can be created from
                    ' another window's constructor.
                    Me.m_FloatDialogWindow = Create__Instance__(Of FloatDialogWindow)(Me.m_FloatDialogWindow)
                    Return Me.m_FloatDialogWindow
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As FloatDialogWindow)
                    If value Is Me.m_FloatDialogWindow Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of FloatDialogWindow)(Me.m_FloatDialogWindow)
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_GrowlNotifications As MicroVK.WPFGrowlNotification.GrowlNotifications

            Public Property GrowlNotifications() As MicroVK.WPFGrowlNotification.GrowlNotifications
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' The type comes from another namespace, but it must still meet the New and
                    ' Window constraints of Create__Instance__.
                    Me.m_GrowlNotifications = Create__Instance__(Of MicroVK.WPFGrowlNotification.GrowlNotifications)(Me.m_GrowlNotifications)
                    Return Me.m_GrowlNotifications
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As MicroVK.WPFGrowlNotification.GrowlNotifications)
                    If value Is Me.m_GrowlNotifications Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of MicroVK.WPFGrowlNotification.GrowlNotifications)(Me.m_GrowlNotifications)
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_MainWindow As MainWindow

            Public Property MainWindow() As MainWindow
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Reading My.Windows.MainWindow from MainWindow's own constructor hits the
                    ' InvalidOperationException in Create__Instance__.
                    Me.m_MainWindow = Create__Instance__(Of MainWindow)(Me.m_MainWindow)
                    Return Me.m_MainWindow
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As MainWindow)
                    If value Is Me.m_MainWindow Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of MainWindow)(Me.m_MainWindow)
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_VideoPlayer As VideoPlayer

            Public Property VideoPlayer() As VideoPlayer
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Same pattern for VideoPlayer.
                    Me.m_VideoPlayer = Create__Instance__(Of VideoPlayer)(Me.m_VideoPlayer)
                    Return Me.m_VideoPlayer
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As VideoPlayer)
                    If value Is Me.m_VideoPlayer Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of VideoPlayer)(Me.m_VideoPlayer)
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Window1 As Window1

            Public Property Window1() As Window1
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Same pattern for Window1.
                    Me.m_Window1 = Create__Instance__(Of Window1)(Me.m_Window1)
                    Return Me.m_Window1
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As Window1)
                    If value Is Me.m_Window1 Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of Window1)(Me.m_Window1)
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowPlayer As WindowPlayer

            Public Property WindowPlayer() As WindowPlayer
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Same pattern for WindowPlayer; its setter below follows the same
                    ' only-Nothing rule.
                    Me.m_WindowPlayer = Create__Instance__(Of WindowPlayer)(Me.m_WindowPlayer)
                    Return Me.m_WindowPlayer
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As WindowPlayer)
                    If value Is Me.m_WindowPlayer Then Return
                    If value IsNot Nothing Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of WindowPlayer)(Me.m_WindowPlayer)
                End Set
            End Property
        End Class
    End Module
End Namespace
