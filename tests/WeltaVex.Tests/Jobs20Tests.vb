Imports System.Windows.Forms
Imports System.Text.RegularExpressions

' J21 (issue 20): network-aware HCAD_COPY, MOVE, ROTATE, MIRROR and SMARTMOVE on a run drawn away from
' the other tests' objects: a public connection KC-25 at (x,0), a DN25 pipe to (x+1000,0) turning up
' to (x+1000,1000), so an elbow joins the pipe and the riser.
Public Class Jobs20Tests

    Private Shared ReadOnly Messages As New List(Of String)

    Private Shared Sub Answer(f As Form)
        Select Case f.GetType().Name
            Case "EquipmentForm" : CType(f.Controls.Find("TypeIdComboBox", True)(0), ComboBox).SelectedIndex = 2 : f.Controls.Find("ElevationTextBox", True)(0).Text = "0"
            Case "PublicConnectionPDForm" : f.Controls.Find("PressureTextBox", True)(0).Text = "4" : CType(f.Controls.Find("DiameterComboBox", True)(0), ComboBox).SelectedIndex = 5
            Case "PipeForm" : CType(f.Controls.Find("DiameterComboBox", True)(0), ComboBox).SelectedIndex = 1
            Case Else : Messages.Add(Convert.ToString(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
        End Select
        f.Controls.Find("OKBtn", True).OfType(Of Button)().FirstOrDefault()?.PerformClick()
        If f.Visible Then f.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>The entities of the drawing as LIST shows them: handle, then its LIST text.</summary>
    Private Shared Function Listed() As Dictionary(Of String, String)
        Return Regex.Matches(Run("LIST"), "^\w+  handle (\w+)  layer [^\n]*\n(    [^\n]*\n)*", RegexOptions.Multiline).Cast(Of Match)().ToDictionary(Function(m) m.Groups(1).Value, Function(m) m.Value)
    End Function

    ''' <summary>The typed lines run; the texts of the entities they added.</summary>
    Private Shared Function Added(ParamArray lines As String()) As List(Of String)
        Dim before As Dictionary(Of String, String) = Listed()
        Run(AddressOf Answer, lines)
        Return Listed().Where(Function(e) Not before.ContainsKey(e.Key)).Select(Function(e) e.Value).ToList()
    End Function

    Private Shared Function HandleOf(text As String) As String
        Return Regex.Match(text, "handle (\w+)").Groups(1).Value
    End Function

    ''' <summary>The handle connection i of the entity links to (stored as a decimal), "0" when free.</summary>
    Private Shared Function Link(text As String, i As Integer) As String
        Return CLng(Regex.Match(text, "Connection_" & i & "_PROP.Connected: \(1 (\d+)\)").Groups(1).Value).ToString("X")
    End Function

    ''' <summary>A point of the entity's geometry (Position, Center, StartPoint...) rounded: "x,y".</summary>
    Private Shared Function Pt(text As String, name As String) As String
        Dim m As Match = Regex.Match(text, " " & name & ": \(([-\d.E+]+),([-\d.E+]+)")
        Return Math.Round(Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)) & "," & Math.Round(Double.Parse(m.Groups(2).Value, Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>The run drawn at x: the texts of the public connection, the pipe, the elbow and the riser.</summary>
    Private Shared Function Draw(x As Integer) As String()
        Dim n As List(Of String) = Added("HCAD_PUBLICCONNECTION", "16", x & ",0", "180", "*cancel*", "HCAD_PIPE", "1", x & ",0", x + 1000 & ",0", x + 1000 & ",1000", "*cancel*")
        Dim elbow As String = n.Single(Function(t) t.Contains("Objects.Elbow)"))
        Return {n.Single(Function(t) t.Contains("Objects.PublicConnection)")), n.Single(Function(t) HandleOf(t) = Link(elbow, 0)), elbow, n.Single(Function(t) HandleOf(t) = Link(elbow, 1))}
    End Function

    ' Copy of the elbow and riser 2000 up: two clones linked to each other, not to the pipe. Elbow and
    ' riser moved away cut the pipe's link on both sides; moved back, the elbow is linked again, and
    ' HCAD_CHECKCONNECTION marks both ends of that link. Rotated 90° about the public connection, the run
    ' keeps its links; elbow and riser mirrored and kept (N) stay linked to the pipe; the whole run mirrored,
    ' the clones are kept beside the sources (N) or replace them (Y).
    <Fact>
    Public Sub CopyMoveRotateAndMirrorKeepTheRunsLinks()
        Messages.Clear()
        Dim r As String() = Draw(20000)
        Dim kc As String = HandleOf(r(0)), pipe As String = HandleOf(r(1)), elbow As String = HandleOf(r(2)), riser As String = HandleOf(r(3))
        Dim c As List(Of String) = Added("HCAD_COPY", elbow & " " & riser, "20000,0", "20000,2000", "*cancel*")
        Dim ce As String = c.Single(Function(t) t.Contains("Objects.Elbow)")), cr As String = c.Single(Function(t) t.Contains("Objects.WaterPipe)"))
        Assert.Equal({"21000,2000", "0", HandleOf(cr), HandleOf(ce)}, {Pt(ce, "Position"), Link(ce, 0), Link(ce, 1), Link(cr, 0)})

        Run(AddressOf Answer, "HCAD_MOVE", elbow & " " & riser, "20000,0", "20000,-3000")
        Dim l As Dictionary(Of String, String) = Listed()
        Assert.Equal({"21000,-3000", "0", "0", riser}, {Pt(l(elbow), "Position"), Link(l(elbow), 0), Link(l(pipe), 1), Link(l(elbow), 1)})
        Dim marks As List(Of String) = Added("HCAD_MOVE", elbow & " " & riser, "20000,-3000", "20000,0", "HCAD_CHECKCONNECTION", elbow, "0")
        l = Listed()
        Assert.Equal({pipe, elbow}, {Link(l(elbow), 0), Link(l(pipe), 1)})
        Assert.Equal({"20984,0", "20984,0"}, marks.Select(Function(t) Pt(t, "Center")))

        Run(AddressOf Answer, "HCAD_ROTATE", String.Join(" ", kc, pipe, elbow, riser), "20000,0", "90")
        l = Listed()
        Assert.Equal({"20000,1000", "19000,1000", pipe, riser}, {Pt(l(elbow), "Position"), Pt(l(riser), "EndPoint"), Link(l(elbow), 0), Link(l(elbow), 1)})
        Run(AddressOf Answer, "HCAD_MIRROR", elbow & " " & riser, "30000,0", "30000,1000", "N")
        l = Listed()
        Assert.Equal({pipe, elbow, "0"}, {Link(l(elbow), 0), Link(l(pipe), 1), Link(l(riser), 1)})

        Dim m As List(Of String) = Added("HCAD_MIRROR", String.Join(" ", kc, pipe, elbow, riser), "18000,0", "18000,1000", "N")
        Dim me1 As String = m.Single(Function(t) t.Contains("Objects.Elbow)"))
        Assert.Equal(4, m.Count)
        Assert.Equal("16000,1000", Pt(me1, "Position"))
        Assert.Equal(4, Listed().Keys.Intersect({kc, pipe, elbow, riser}).Count())
        Dim m2 As List(Of String) = Added("HCAD_MIRROR", String.Join(" ", m.Select(AddressOf HandleOf)), "0,5000", "1000,5000", "Y")
        Dim me2 As String = m2.Single(Function(t) t.Contains("Objects.Elbow)"))
        Assert.Equal("16000,9000", Pt(me2, "Position"))
        Assert.Empty(Listed().Keys.Intersect(m.Select(AddressOf HandleOf)))
        Assert.Contains(Link(me2, 1), m2.Select(AddressOf HandleOf))
        Assert.Empty(Messages)
    End Sub

    ' The elbow moved 500 down drags what is linked to it: the riser stretches (its top stays), the
    ' horizontal pipe and its public connection follow, and the links stay.
    <Fact>
    Public Sub SmartMoveDragsTheLinkedObjectsAndStretchesThePipes()
        Messages.Clear()
        Dim r As String() = Draw(40000)
        Run(AddressOf Answer, "HCAD_SMARTMOVE", HandleOf(r(2)), "41000,0", "41000,-500")
        Dim l As Dictionary(Of String, String) = Listed()
        Assert.Equal({"40000,-500", "40000,-500", "41000,-500", "41000,-484", "41000,1000"}, {Pt(l(HandleOf(r(0))), "Position"), Pt(l(HandleOf(r(1))), "StartPoint"), Pt(l(HandleOf(r(2))), "Position"), Pt(l(HandleOf(r(3))), "StartPoint"), Pt(l(HandleOf(r(3))), "EndPoint")})
        Assert.Equal({HandleOf(r(1)), HandleOf(r(3))}, {Link(l(HandleOf(r(2))), 0), Link(l(HandleOf(r(2))), 1)})
        Assert.Empty(Messages)
    End Sub

    ' Enter at the selection prompt ends the command and changes nothing.
    <Fact>
    Public Sub AnEmptySelectionEndsTheCommandWithoutChange()
        Messages.Clear()
        Draw(60000)
        Dim before As String = Run("LIST")
        Dim text As String = Run(AddressOf Answer, "HCAD_MOVE", "", "HCAD_SMARTMOVE", "")
        Assert.Equal(before, Run("LIST"))
        Assert.DoesNotContain("Mozgatás alappontjának", text)
        Assert.Empty(Messages)
    End Sub
End Class
