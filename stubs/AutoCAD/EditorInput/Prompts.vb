' Stand-in for the host's prompt options and results (EditorInput): what the plug-in sets on a
' prompt and reads back from the answer typed on the stand-in's command line.

Namespace EditorInput

    ''' <summary>
    ''' The options classes collect the message, keywords, defaults and AllowNone or
    ''' AllowArbitraryInput flags that the Editor's prompt loops read, and the results carry a
    ''' status plus a value or keyword string. PromptText builds the shown line from these options:
    ''' for example, the message "Count: " with default 3 becomes "Count &lt;3&gt;: ".
    ''' </summary>
    Public Enum PromptStatus
        OK
        Cancel
        None
        [Error]
        Keyword
    End Enum

    ''' <summary>Keywords a prompt accepts: the global name is returned, the local name may be typed too.</summary>
    Public Class KeywordCollection
        Implements IEnumerable

        Friend ReadOnly GlobalNames As New List(Of String)
        Friend ReadOnly LocalNames As New List(Of String)

        Public Sub Add(globalAndLocalName As String)
            Add(globalAndLocalName, globalAndLocalName)
        End Sub

        Public Sub Add(globalName As String, localName As String)
            GlobalNames.Add(globalName)
            LocalNames.Add(localName)
        End Sub

        ''' <summary>The global name of the keyword typed (either name, any case), or Nothing.</summary>
        Friend Function Match(text As String) As String
            For i As Integer = 0 To GlobalNames.Count - 1
                If String.Equals(GlobalNames(i), text, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(LocalNames(i), text, StringComparison.OrdinalIgnoreCase) Then Return GlobalNames(i)
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GlobalNames.GetEnumerator()
        End Function
    End Class

    Public Class PromptOptions
        Public Property Message As String
        Public ReadOnly Property Keywords As New KeywordCollection

        Public Sub New(message As String)
            Me.Message = message
        End Sub

        ''' <summary>The text shown on the command line: message, keywords and the default.</summary>
        Friend Overridable Function PromptText() As String
            Dim s As String = Message
            If Keywords.LocalNames.Count > 0 Then s = s.TrimEnd(":"c, " "c) & " [" & String.Join("/", Keywords.LocalNames) & "]: "
            Return s
        End Function
    End Class

    Public Class PromptEditorOptions
        Inherits PromptOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptCornerOptions
        Inherits PromptEditorOptions

        ''' <summary>Text that is not a point comes back with Status Keyword.</summary>
        Public Property AllowArbitraryInput As Boolean
        Public Property AllowNone As Boolean

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptPointOptions
        Inherits PromptCornerOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptEditorOptions

        Public Property AllowNone As Boolean

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptNumericalOptions
        Inherits PromptEditorOptions

        Public Property AllowNone As Boolean
        Friend HasDefault As Boolean

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptIntegerOptions
        Inherits PromptNumericalOptions

        Private m_Default As Integer

        ''' <summary>Setting a default makes Enter answer with it.</summary>
        Public Property DefaultValue As Integer
            Get
                Return m_Default
            End Get
            Set(value As Integer)
                m_Default = value
                HasDefault = True
            End Set
        End Property

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Friend Overrides Function PromptText() As String
            Return If(HasDefault, MyBase.PromptText().TrimEnd(":"c, " "c) & " <" & m_Default & ">: ", MyBase.PromptText())
        End Function
    End Class

    Public Class PromptDoubleOptions
        Inherits PromptNumericalOptions

        Private m_Default As Double

        Public Property DefaultValue As Double
            Get
                Return m_Default
            End Get
            Set(value As Double)
                m_Default = value
                HasDefault = True
            End Set
        End Property

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Friend Overrides Function PromptText() As String
            Return If(HasDefault, MyBase.PromptText().TrimEnd(":"c, " "c) & " <" & m_Default.ToString(Globalization.CultureInfo.InvariantCulture) & ">: ", MyBase.PromptText())
        End Function
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions

        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptSelectionOptions
        Public Property AllowSubSelections As Boolean
    End Class

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String

        Friend Sub New(status As PromptStatus, Optional stringResult As String = Nothing)
            Me.Status = status
            Me.StringResult = stringResult
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult

        Public ReadOnly Property Value As Geometry.Point3d

        Friend Sub New(status As PromptStatus, value As Geometry.Point3d, Optional stringResult As String = Nothing)
            MyBase.New(status, stringResult)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult

        Public ReadOnly Property Value As Double

        Friend Sub New(status As PromptStatus, value As Double)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptIntegerResult
        Inherits PromptResult

        Public ReadOnly Property Value As Integer

        Friend Sub New(status As PromptStatus, value As Integer)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult

        Public ReadOnly Property ObjectId As DatabaseServices.ObjectId

        Friend Sub New(status As PromptStatus, id As DatabaseServices.ObjectId)
            MyBase.New(status)
            ObjectId = id
        End Sub
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet

        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
    End Class

End Namespace
