' Provides two commands that write multi-line summary text for a picked room or a heating/cooling
' group onto the magenta _PL_LABEL_SURFACE layer. Each command prompts for the object, then for a
' font size whose default is the last size entered. It passes the text built by one of the
' Get...Text helpers to PlaceText, and SumCircuit joins per-circuit values for wet groups.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports WeltaVex.Base
Imports WeltaVex.Objects
Imports System.Xml.Serialization

Public Class HCLabel
    ''' <summary>
    ''' Shared, so a size entered in either command becomes the default for the next run of both.
    ''' </summary>
    Private Shared defaultFontSize As Integer = 100
    <CommandMethod("HCAD_HCROOMLABEL")> _
    Public Sub HCRoomLabel()
        Using db As Base.Document = AcadExtension.GetCurrentDocument
            Dim selectedRoom As Room = db.PromptUser(Of Room)("Válasszon egy helyiséget")
            If selectedRoom Is Nothing Then Exit Sub
            Dim fontSizeOptions As New PromptIntegerOptions("Betű mérete:")
            fontSizeOptions.DefaultValue = defaultFontSize
            ' The layer is created before the font prompt, so it exists even if that prompt is
            ' cancelled.
            WrapperCache.Instance.CreateLayer(db.document, "_PL_LABEL_SURFACE", System.Drawing.Color.Magenta)
            Dim fontSizeResult As PromptIntegerResult = db.document.Editor.GetInteger(fontSizeOptions)
            If fontSizeResult.Status <> PromptStatus.OK Then Exit Sub
            defaultFontSize = fontSizeResult.Value
            db.PlaceText(GetRoomText(selectedRoom), fontSizeResult.Value, "_PL_LABEL_SURFACE")
        End Using
    End Sub

    <CommandMethod("HCAD_HCWETLABEL")> _
    Public Sub HCWetLabel()
        Using db As Base.Document = AcadExtension.GetCurrentDocument
            Dim dwgroup As DryWetGroup = db.PromptUser(Of DryWetGroup)("Válasszon egy hűtési/fűtési csoportot!")
            If dwgroup Is Nothing Then Exit Sub
            WrapperCache.Instance.CreateLayer(db.document, "_PL_LABEL_SURFACE", System.Drawing.Color.Magenta)
            Dim fontSizeOptions As New PromptIntegerOptions("Betű mérete:")
            fontSizeOptions.DefaultValue = defaultFontSize
            Dim fontSizeResult As PromptIntegerResult = db.document.Editor.GetInteger(fontSizeOptions)
            If fontSizeResult.Status <> PromptStatus.OK Then Exit Sub
            defaultFontSize = fontSizeResult.Value
            ' This is an exact runtime type test: any group whose type is not exactly WetGroup is
            ' cast to DryGroup and gets the dry text.
            If dwgroup.[GetType] Is GetType(WetGroup) Then
                db.PlaceText(GetWetText(DirectCast(dwgroup, WetGroup)), fontSizeResult.Value, "_PL_LABEL_SURFACE")
            Else
                Dim fields As DryField() = (From x As Wrapper In db.GetParts(dwgroup.Handle) Select p = TryCast(x, DryField) Where p IsNot Nothing).ToArray()
                db.PlaceText(GetDryText(DirectCast(dwgroup, DryGroup), fields), fontSizeResult.Value, "_PL_LABEL_SURFACE")
            End If
        End Using
    End Sub

    Private Function GetDryText(group As DryGroup, fields As DryField()) As String
        Dim t As String = ""
        t &= "Sorszám: " & group.DryNumber.ToString & Environment.NewLine
        t &= "Fűtési teljesítmény: " & group.HeatingPower.ToString("F2") & "W" & Environment.NewLine
        t &= "Hűtési teljesítmény: " & group.CoolingPower.ToString("F2") & "W" & Environment.NewLine
        ' Pipe length is divided by 1000 to give metres; for example, 12345 prints as 12.35m.
        t &= "Cső hossz: " & (group.PipeLength(Nothing) / 1000.0).ToString("F2") & "m"
        Return t
    End Function

    Private Function GetWetText(group As WetGroup) As String
        Dim t As String = ""
        t &= "Fűtési teljesítmény: " & group.HeatingPower.ToString("F2") & "W" & Environment.NewLine
        t &= "Hűtési teljesítmény: " & group.CoolingPower.ToString("F2") & "W" & Environment.NewLine
        t &= "Csőosztás: " & SumCircuit(group, Function(item) item.PipeDist.ToString) & "mm" & Environment.NewLine
        ' A circuit's length is item(0) plus item(k) only while Register exceeds k, up to item(8).
        ' Register 3 sums item(0)+item(1)+item(2), and Register 0 or 1 gives item(0) alone. No
        ' unit conversion is applied before the m suffix.
        t &= "Cső hossz: " & SumCircuit(group, Function(item) (item(0) + (If(item.Register > 1, item(1), 0)) + (If(item.Register > 2, item(2), 0)) + (If(item.Register > 3, item(3), 0)) + (If(item.Register > 4, item(4), 0)) + (If(item.Register > 5, item(5), 0)) + (If(item.Register > 6, item(6), 0)) + (If(item.Register > 7, item(7), 0)) + (If(item.Register > 8, item(8), 0))).ToString) & "m" & Environment.NewLine
        t &= "Regiszterek: " & SumCircuit(group, Function(item) item.Register.ToString) & Environment.NewLine
        ' CalcArea is divided by 1000000; for example, 12500000 prints as 12.50m².
        t &= "Terület: " & (group.CalcArea / 1000000).ToString("F2") & "m²"
        Return t
    End Function

    ''' <summary>
    ''' Joins the selector's results in circuit order with slashes, such as 150/200/150. A group
    ''' without circuits yields an empty string.
    ''' </summary>
    Private Function SumCircuit(group As WetGroup, ByRef selector As Func(Of Circuit, String)) As String
        Dim result As String = ""
        If group.CircuitCount > 0 Then
            result = selector(group(0))
        End If
        Dim c As Circuit
        For i = 1 To group.CircuitCount - 1
            c = group(i)
            result &= "/" & selector(c)
        Next
        Return result
    End Function

    Private Function GetRoomText(targetRoom As Room) As String
        Dim t As String = ""
        ' Heating power adds surface-heated and other heated power. Area is printed without
        ' scaling, unlike the group area.
        t &= "Fűtési teljesítmény: " & (targetRoom.SurfaceHeatedPower + targetRoom.HeatedPower).ToString("F2") & "W" & Environment.NewLine
        t &= "Hűtési teljesítmény: " & targetRoom.SurfaceCooledPower.ToString("F2") & "W" & Environment.NewLine
        t &= "Terület: " & targetRoom.Area.ToString("F2") & "m²"
        Return t
    End Function
End Class
