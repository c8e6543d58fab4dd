' Stand-in for the CAD host's colour value (Autodesk.AutoCAD.Colors.Color, ColorMethod): a colour
' taken from the layer or the block, a colour index, or a true RGB colour.
Namespace Colors

    ''' <summary>
    ''' The host's ColorMethod has further members, such as ByPen, Foreground and None, which this
    ''' stub leaves out, so code that tests for them cannot be built against it.
    ''' </summary>
    Public Enum ColorMethod
        ByLayer
        ByBlock
        ByColor
        ByAci
    End Enum

    Public NotInheritable Class Color

        Private ReadOnly m_Method As ColorMethod
        Private ReadOnly m_Index As Short
        Private ReadOnly m_Red As Byte
        Private ReadOnly m_Green As Byte
        Private ReadOnly m_Blue As Byte

        Private Sub New(ByVal method As ColorMethod, ByVal index As Short, ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)
            m_Method = method
            m_Index = index
            m_Red = red
            m_Green = green
            m_Blue = blue
        End Sub

        Public Shared Function FromColorIndex(ByVal colorMethod As ColorMethod, ByVal colorIndex As Short) As Color
            Return New Color(colorMethod, colorIndex, 0, 0, 0)
        End Function

        Public Shared Function FromRgb(ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte) As Color
            Return New Color(ColorMethod.ByColor, 0, red, green, blue)
        End Function

        Public Shared Function FromColor(ByVal value As System.Drawing.Color) As Color
            Return FromRgb(value.R, value.G, value.B)
        End Function

        Public ReadOnly Property ColorMethod() As ColorMethod
            Get
                Return m_Method
            End Get
        End Property

        Public ReadOnly Property ColorIndex() As Short
            Get
                Return m_Index
            End Get
        End Property

        Public ReadOnly Property Red() As Byte
            Get
                Return m_Red
            End Get
        End Property

        Public ReadOnly Property Green() As Byte
            Get
                Return m_Green
            End Get
        End Property

        Public ReadOnly Property Blue() As Byte
            Get
                Return m_Blue
            End Get
        End Property

        ''' <summary>
        ''' BYLAYER, BYBLOCK (with the index when one was given), the index, or R,G,B.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case m_Method
                Case ColorMethod.ByColor
                    Return m_Red.ToString() & "," & m_Green.ToString() & "," & m_Blue.ToString()
                Case ColorMethod.ByAci
                    Return m_Index.ToString()
                Case Else
                    Return m_Method.ToString().ToUpperInvariant() & If(m_Index <> 0, " " & m_Index.ToString(), "")
            End Select
        End Function

    End Class

End Namespace
