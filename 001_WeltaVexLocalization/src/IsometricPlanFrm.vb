' Supplies the English captions of the isometric plan settings dialog as string constants nested
' in the partial PlanGenerator, which PlanGenerator.vb also extends. Const values are copied into
' the calling code at compile time, so changing a caption means rebuilding the code that uses it.
Partial Public Class PlanGenerator

    Public Class IsometricPlanFrm
        Public Const UnitLabel As String = "Drawing unit [1/1000 mm]"

        Public Const BlockMultLabel = "Multiplier block"

        Public Const VerticalGroupBox As String = "Vertical"
        Public Const VertGT3Label As String = "> 3 m"
        Public Const VertLTE3Label As String = "<= 3 m"

        Public Const HorizontalGroupBox As String = "Horizontal"
        ''' <summary>
        ''' The four horizontal labels name length bands that meet with no overlap and use a decimal
        ''' comma. For example, 2 m falls under the next label and exactly 0,7 m under the last.
        ''' </summary>
        Public Const HorizGT3Label As String = "> 3 m"
        Public Const HorizGT15LTE3Label As String = "1,5 m < and <= 3 m"
        Public Const HorizGT07LTE15Label As String = "0,7 m < and <= 1,5 m"
        Public Const HorizLTE07Label As String = "<= 0,7 m"

        Public Const BlockGroupBox As String = "Display blocks"

        Public Const TightenCheckBox As String = "Coupling"
        Public Const FixPointCheckBox As String = "Fix grip"
        Public Const VertHoriCheckBox As String = "Vertical-horizontal fracture direction"
        Public Const HoriHoriCheckBox As String = "Horizontal-horizontal fracture direction"

        Public Const OKBtn As String = "OK"
        Public Const CancelBtn As String = "Cancel"
        Public Const DefaultBtn As String = "Default"
        Public Const FormText As String = "Isometric"
        Public Const ErrDocNotInProject = "The current document is not part of the project!"
    End Class

End Class
