''' <summary>
''' Exposes the running assembly's metadata through a read-only Info property.
''' </summary>
Public Class Application

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()> _
        Get
            ' Each access builds a new AssemblyInfo for the assembly containing this code.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
