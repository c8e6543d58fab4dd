' Stand-in for the CAD host's runtime object and class (Autodesk.AutoCAD.Runtime.RXObject, RXClass):
' the base of the host's objects, with copying and the runtime class of a managed type.
Namespace Runtime

    Public Class RXObject
        Inherits DisposableWrapper

        ''' <summary>
        ''' A copy of this object; derived objects that hold more than plain values override it.
        ''' </summary>
        Public Overridable Function Clone() As Object
            Return MemberwiseClone()
        End Function

        ''' <summary>
        ''' Takes over the state of another object of the same kind; the objects that support it
        ''' override this.
        ''' </summary>
        Public Overridable Sub CopyFrom(ByVal source As RXObject)
            Throw New Exception(ErrorStatus.NotApplicable)
        End Sub

        Private Shared ReadOnly s_Classes As New Dictionary(Of Type, RXClass)

        ''' <summary>
        ''' The one runtime class of the type, so that the same type always gives the same class.
        ''' </summary>
        Public Shared Function GetClass(ByVal type As Type) As RXClass
            If Not s_Classes.ContainsKey(type) Then s_Classes.Add(type, New RXClass(type))
            Return s_Classes(type)
        End Function

    End Class

    Public Class RXClass
        Inherits RXObject

        Private ReadOnly m_Type As Type

        Friend Sub New(ByVal type As Type)
            m_Type = type
        End Sub

        ''' <summary>
        ''' True for objects of this class or a class derived from it.
        ''' </summary>
        Friend Function IsInstance(ByVal obj As Object) As Boolean
            Return m_Type.IsInstanceOfType(obj)
        End Function

    End Class

End Namespace
