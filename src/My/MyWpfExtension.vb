' Gives WPF code the My.Application, My.Computer, My.User, My.Log and My.Windows shortcuts.
' Computer, User, Log and MyWindows come from per-thread providers, so each thread lazily gets its
' own instance. MyWindows holds one default instance per Window type. Reading that instance calls
' Create__Instance__, which builds the window on first use. Assigning Nothing calls
' Dispose__Instance__, which drops the window so the next read builds a fresh one.
Namespace My
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MyWpfExtension
        ''' <summary>
        ''' GetInstance on these providers returns an instance that belongs to the calling thread,
        ''' creating it on that thread's first call.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)

        Friend ReadOnly Property Application() As Global.TXTAccess.Application
            Get
                ' Throws InvalidCastException if the running application object is not
                ' TXTAccess.Application, and yields Nothing when no WPF Application exists.
                Return CType(Global.System.Windows.Application.Current, Global.TXTAccess.Application)
            End Get
        End Property

        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance
            End Get
        End Property

        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance
            End Get
        End Property

        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerHidden()> _
        Friend ReadOnly Property Windows() As MyWindows
            Get
                Return s_Windows.GetInstance
            End Get
        End Property

        ''' <summary>
        ''' Makes Visual Basic give MyWindows a property for each Window subclass in the project,
        ''' wired to the two methods named here.
        ''' </summary>
        <Global.Microsoft.VisualBasic.MyGroupCollection("System.Windows.Window", "Create__Instance__", "Dispose__Instance__", "My.MyWpfExtenstionModule.Windows")> _
        <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows

            ''' <summary>
            ''' Per-thread set of window types whose constructors are running; it stays Nothing
            ''' until the thread's first creation.
            ''' </summary>
            <Global.System.ThreadStatic()> _
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable

            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal Instance As T) As T
                If Instance Is Nothing Then
                    ' A type already in the set means a window's constructor is reading its own
                    ' default instance, and throwing stops endless recursive construction.
                    If s_WindowBeingCreated IsNot Nothing Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable()
                    End If
                    ' The key is added before New T and removed after it, so only reads made
                    ' during construction hit the check above.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Dim created As T = New T()
                    s_WindowBeingCreated.Remove(GetType(T))
                    Return created
                End If
                Return Instance
            End Function

            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                instance = Nothing
            End Sub

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Sub New()
            End Sub

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode()
            End Function

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Shadows Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                Return MyBase.ToString()
            End Function
        End Class
    End Module
End Namespace
