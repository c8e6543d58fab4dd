' Adds to the partial PlanGenerator the layer names, prompts, plan name parts and error texts of
' the plan generation commands, grouped by command into nested constant classes.
Partial Public Class PlanGenerator
    Class IsometricPlan
        Public Const LayerName = "_ISOMETRIC"
    End Class

    Class HInput
        Public Const title = "Height data"
        Public Const l1 = "Slab thickness:"
        Public Const l2 = "Ceiling height:"
    End Class

    Class Section
        Public Const spname = "Section Plan"
        Public Const layername = "section_plan"
        Public Const templatename = "Template2"
        ''' <summary>
        ''' C and Ci share a leading letter, as do H, HS and HR, so matching on a prefix instead of
        ''' the whole code would confuse them.
        ''' </summary>
        Public Const cold = "C"
        Public Const hot = "H"
        Public Const circ = "Ci"
        Public Const soil = "S"
        Public Const hs = "HS"
        Public Const hr = "HR"
    End Class

    Class Ground
        ''' <summary>
        ''' Starts with a backslash, so Path.Combine would treat it as rooted and drop any base
        ''' folder. Plain concatenation keeps the base.
        ''' </summary>
        Public Const dwgpath = "\Template\Template2.dwg"
        Public Const bdquery As String = "Please enter the break distance"
        Public Const groundplanname = "Ground_Plan - "
        Public Const groundplannameh = "Heating Ground_Plan - "
        Public Const isometricplanname = "Isometric - "
        Public Const groundplanfail = "Failed"
        Public Const groundPostFix = " - groundplan"
    End Class

    Class DocReplacer
        Public Const LevelNotFound = "Level not found!"
        Public Const PipeInStrang = "Pipe is a part of a strang!"
        Public Const wrongouterc As String = "Wrong outer connection"
    End Class

    Public Class Commands
        Public Const SelectPipe = "Please select a pipe!"
        Public Const ObjectIsNotValid As String = "Object is not valid!"
    End Class

End Class
