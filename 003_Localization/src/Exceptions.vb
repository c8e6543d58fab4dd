' Holds Hungarian failure texts about pipe graph data and about openings that exceed their wall,
' read as, for example, Exceptions.Objects.Y0NotFound.
Option Compare Text

Public Class Exceptions
    Public Class Objects
        Public Const PipeGraphTableNotFound As String = "PipeGraph tábla nem található"
        Public Const Y0NotFound As String = "A cső Y0 értéke nem található!"
        Public Const GradNotFound As String = "A cső Grad értéke nem található!"
        Public Const ValuesNotFound As String = "A csőhöz tartozó értékek nem találhatók!"
        Public Const OpeningWidthGreaterThanWall As String = "A nyílászáró szélesebb, mint a fal!"
        Public Const OpeningHeightGreaterThanWall As String = "A nyílászáró magasabb, mint a fal!"
        ''' <summary>
        ''' The first of these two covers a single opening; the second covers the summed area of all
        ''' openings on a wall.
        ''' </summary>
        Public Const OpeningAreaGreaterThanWall As String = "A nyílászáró területe nagyobb, mint a fal területe!"
        Public Const OpeningAreasGreaterThanWall As String = "A nyílászárók összterülete nagyobb, mint a fal területe!"
    End Class
End Class
