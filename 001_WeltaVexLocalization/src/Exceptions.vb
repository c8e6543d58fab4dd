''' <summary>
''' Message texts, not exception types, held as constants in the nested Objects class and read as
''' Exceptions.Objects.Name. The opening messages compare width, height, one opening's area and the
''' summed area of all openings with the wall's.
''' </summary>
Public Class Exceptions
  Public Class Objects
    Public Const PipeGraphTableNotFound As String = "PipeGraph table not found"
    Public Const Y0NotFound As String = "Y0 value of pipe not found!"
    Public Const GradNotFound As String = "Grad value of pipe not found!"
    Public Const ValuesNotFound As String = "Values of pipe not found!"


    Public Const OpeningWidthGreaterThanWall As String = "The width of the opening greater than the width of the wall!"
    Public Const OpeningHeightGreaterThanWall As String = "The height of the opening greater than the height of the wall!"
    Public Const OpeningAreaGreaterThanWall As String = "The area of the opening greater than the area of the wall!"
    Public Const OpeningAreasGreaterThanWall As String = "The area of the openings greater than the area of the wall!"
  End Class
End Class
