' Stand-in for the CAD host's command registration (Autodesk.AutoCAD.Runtime.CommandMethodAttribute,
' CommandFlags, IExtensionApplication, LispFunctionAttribute): how a loaded assembly names its
' start-up class, its commands with their flags, and the functions LISP may call.
Namespace Runtime

    ''' <summary>
    ''' Only these five flags exist here, and their values need not match the host's; the host's
    ''' enum has many more, such as Transparent.
    ''' </summary>
    <Flags()>
    Public Enum CommandFlags
        Modal = 0
        UsePickSet = 1
        Redraw = 2
        NoUndoMarker = 4
        Session = 8
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Private ReadOnly m_GlobalName As String
        Private ReadOnly m_Flags As CommandFlags

        Public Sub New(ByVal globalName As String)
            Me.New(globalName, CommandFlags.Modal)
        End Sub

        Public Sub New(ByVal globalName As String, ByVal flags As CommandFlags)
            m_GlobalName = globalName
            m_Flags = flags
        End Sub

        Public ReadOnly Property GlobalName() As String
            Get
                Return m_GlobalName
            End Get
        End Property

        Public ReadOnly Property Flags() As CommandFlags
            Get
                Return m_Flags
            End Get
        End Property

    End Class

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class LispFunctionAttribute
        Inherits Attribute

        Private ReadOnly m_GlobalName As String

        Public Sub New(ByVal globalName As String)
            m_GlobalName = globalName
        End Sub

        Public ReadOnly Property GlobalName() As String
            Get
                Return m_GlobalName
            End Get
        End Property

    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

End Namespace
