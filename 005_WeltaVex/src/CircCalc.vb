' Sizes a tree of pipes and accumulates its pressure losses. CircCalcMain takes the caller's
' Hashtable of circpipetable entries keyed by pipe id, links each pipe into its parent's
' postpipeids and turns the summed pipe length into a root flow. Calc_len gives every pipe the
' length of its downstream subtree, and FlowCalc splits the root flow down the tree in proportion
' to those lengths. Each non-fixed pipe's diameter is then stepped through its family catalog by
' velocity, and PressureLossTill adds the per-pipe losses from the root outward. Each step needs
' the previous one's results, so the order must be kept.
Option Compare Text
Imports WeltaVex.Objects
Imports WeltaVex.Database
Public Class CircOutputtable
    Public pipeid As Integer
    Public V As Double
    Public length As Double
    Public vflow As Double
    Public p_commas As Double
    Public D As Double
    Public p_s As Double

End Class

Public Class CircCalc

    ''' <summary>
    ''' Pipe id → circpipetable; CircCalcMain replaces it with the caller's table.
    ''' </summary>
    Private pipetables As New Hashtable
    ''' <summary>
    ''' End pipe id → length of its path up to the root, as returned by Calc_len.
    ''' </summary>
    Private lengthtables As New Hashtable
    Private actualpath As New ArrayList
    ''' <summary>
    ''' Only zeroed at construction, so a second CircCalcMain on the same instance adds to the first
    ''' total. lengthtables.Add then throws for end pipes already stored.
    ''' </summary>
    Private fullength As Double = 0
    Private mcglobal As Double
    ''' <summary>
    ''' Instance-level catalog caches filled by Calculations.GetDiameters_ElseParams, separate from
    ''' the Shared ones in Calculations.
    ''' </summary>
    Private family_diameter_innerdiameter_else As New Dictionary(Of Integer, Dictionary(Of Double, List(Of Double)))
    Private family_diameter As New Dictionary(Of Integer, List(Of Double))

    Private ttable As TemperatureTable

    ''' <summary>
    ''' Kéri az összes kijelölt elemet és lekérdezi a DBből az átmérőket,
    ''' összeállít egy listát hogy van átmérő, kér egy temperaturetable objectet, eldől hogy kell vagy nem kell default temp-t hasznalni,
    ''' Képez egy nextpipes-bol egy preid-ből (listaként) egy postpipeid listát a csó "gyereket" igy kapunk (legyen a neve: pipeid - postpipeid)
    ''' megkeresi azt a csövet aminek (és a hozzá kotodo vezetek hosszanak osszesen) a leghosszabb az eleti hossza
    ''' a hossz / temperaturelementtable.fajho /(deltaT*2 és a tömeget adja meg kg/h-ban
    ''' </summary>
    Public Function CircCalcMain(ByRef returnstring As String, ByRef pipet As Hashtable) As Integer
        pipetables = pipet

        Dim starter As Integer
        Dim r As Integer
        'lekérdezzük a fütési hőmérsékletet
        Dim actpipe As New circpipetable
        Dim hwtemp As Integer = WeltaVex.ProjectMan.ProjectManager.Instance.Project.GetProperty("HWTemperature")
        ttable = New TemperatureTable(hwtemp)
        'berakjuk a családok átmérő listáját is inicializáljuk mindenféle másál cuccot is

        For Each pkey As Object In pipetables.Keys
            actpipe = CType(pipetables.Item(pkey), circpipetable)
            If Not family_diameter_innerdiameter_else.ContainsKey(actpipe.family) Then
                Dim pip As Objects.Pipe = TryCast(actpipe.psr.PipeSystem, Pipe)
                Dim waterpipe_pipetype As String = "waterpipe"
                If pip IsNot Nothing Then
                    waterpipe_pipetype = pip.TableName
                End If
                Calculations.GetDiameters_ElseParams(actpipe.family, waterpipe_pipetype, family_diameter, family_diameter_innerdiameter_else)
            End If
            actpipe.p_s = 0
            actpipe.p_sum = 0
            actpipe.v_flow = 0
            ' A pipe with preid > 0 is appended to its parent's postpipeids, which are not cleared
            ' first. Any other pipe becomes the root, and if several qualify the last one iterated
            ' wins.
            If actpipe.preid > 0 Then
                Dim ac As New circpipetable
                ac = CType(pipetables.Item(actpipe.preid), circpipetable)
                ac.postpipeids.Add(CInt(pkey))
            Else
                r = CInt(pkey)
                starter = r
            End If
            fullength += actpipe.length
        Next
        Dim vege_index As Integer = 0
        Dim vege_max As Double = 0
        Dim vege As Integer = 0
        For Each pkey As Object In pipetables.Keys
            actpipe = CType(pipetables.Item(pkey), circpipetable)
            ' Only end pipes start a Calc_len walk, which also writes branchlength into every pipe
            ' on the way up; vege keeps the end pipe with the longest path.
            If actpipe.postpipeids.Count = 0 Then
                Dim leng As Double = Calc_len(CInt(pkey))
                'ez az utolso pipe id-t adja vissza, mindegyikhez ráhúzzuk a hosszt
                lengthtables.Add(pkey, leng)
                If vege_max < leng Then
                    vege_max = leng
                    vege = CInt(pkey)
                End If
            End If
        Next
        r = vege
        ' For a total length of 100 and a Fajho of 4.19, this gives 1100 / 8380 ≈ 0.131 for the
        ' root.
        mcglobal = (fullength * 11) / (ttable.Fajho * 2 * 1000)

        FlowCalc(starter, mcglobal)

        'átmérő fix számolgatására
        For Each pkey As Object In pipetables.Keys
            actpipe = CType(pipetables.Item(pkey), circpipetable)
            ' The velocity uses element 0 of the catalog entry, the inner diameter.
            ' actpipe.diameter must be one of the family's catalog diameters, or this lookup
            ' throws KeyNotFoundException.
            actpipe.v_flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(actpipe.family)(actpipe.diameter)(0), actpipe.flow)

            If Not actpipe.fix Then
                If actpipe.v_flow > 0.5 Then
                    ' Steps one catalog size up while the velocity exceeds 0.5 and the largest
                    ' size is not yet reached. The following test then steps down while it is
                    ' below 0.2 and above the smallest size.
                    While (actpipe.v_flow > 0.5) AndAlso (actpipe.diameter < family_diameter(actpipe.family)(family_diameter(actpipe.family).Count - 1))
                        actpipe.diameter = family_diameter(actpipe.family)(family_diameter(actpipe.family).IndexOf(actpipe.diameter) + 1)
                        actpipe.v_flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(actpipe.family)(actpipe.diameter)(0), actpipe.flow)
                    End While
                End If
                If actpipe.v_flow < 0.2 Then
                    While (actpipe.v_flow < 0.2) AndAlso (actpipe.diameter > family_diameter(actpipe.family)(0))
                        actpipe.diameter = family_diameter(actpipe.family)(family_diameter(actpipe.family).IndexOf(actpipe.diameter) - 1)
                        actpipe.v_flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(actpipe.family)(actpipe.diameter)(0), actpipe.flow)
                    End While
                End If
            End If
            ' p_sum is the friction loss times 1.4, and it is the value PressureLossTill
            ' accumulates.
            actpipe.p_s = Calculations.PipePressureCalc(actpipe.flow, family_diameter_innerdiameter_else(actpipe.family)(actpipe.diameter)(0), actpipe.length, ttable)
            actpipe.p_sum = actpipe.p_s * 1.4
        Next
        PressureLossTill(starter, 0)


        returnstring = "OK"
        Return 1
    End Function


    ''' <summary>
    ''' Walks from an end pipe up through preid until the id is ≤ 0 and returns the whole path
    ''' length. A pipe still below 0.001 stores its own length plus the length below it. An already
    ''' visited pipe instead gets the length below the first visited pipe of this walk. Example: for
    ''' root A (10) with children B (5) and C (7), walking B sets B to 5 and A to 15, and walking C
    ''' sets C to 7 and adds 7 to A, giving 22 in either order.
    ''' </summary>
    Private Function Calc_len(ByVal pipecounter As Integer) As Double

        Dim actcircpipe As New circpipetable
        Dim len As Double = 0
        Dim pressure As Double = 0
        Dim lencount As Integer = 0


        While pipecounter > 0
            actcircpipe = CType(pipetables.Item(pipecounter), circpipetable)
            If actcircpipe.branchlength < 0.001 Then
                actcircpipe.branchlength += actcircpipe.length
                actcircpipe.branchlength += len
            Else
                'elso csobol osszegyujtjuk az elozo hosszakat
                If lencount = 0 Then
                    pressure = len
                End If
                actcircpipe.branchlength += pressure
                lencount = 1
            End If
            len += actcircpipe.length
            pipecounter = actcircpipe.preid
        End While
        Return len
    End Function

    ''' <summary>
    ''' Sets each pipe's p_losstill to the sum of p_sum from the root down to and including that
    ''' pipe, so a root with 100 and a child with 50 give the child 150.
    ''' </summary>
    Private Sub PressureLossTill(ByVal pipecounter As Integer, Optional ByVal p As Double = 0)
        Dim actcircpipe As circpipetable = CType(pipetables.Item(pipecounter), circpipetable)
        p += actcircpipe.p_sum
        actcircpipe.p_losstill = p
        Dim apid As Integer
        For Each apid In actcircpipe.postpipeids
            PressureLossTill(apid, p)
        Next
    End Sub


    ''' <summary>
    ''' Stores flow·1000/972 as this pipe's flow. Each child is handed the unscaled incoming flow
    ''' times its branchlength over the children's total; for 0.13 with children of 10 and 7, they
    ''' receive 0.13·10/17 and 0.13·7/17.
    ''' </summary>
    Private Sub FlowCalc(ByVal pipecounter As Integer, ByVal flow As Double)
        Dim actcircpipe As circpipetable = CType(pipetables.Item(pipecounter), circpipetable)
        actcircpipe.flow = (flow * 1000) / 972  'tonna-kg
        Dim branchsum As Double = 0

        Dim actpostpipeid As Integer
        For Each actpostpipeid In actcircpipe.postpipeids
            branchsum += CType(pipetables.Item(actpostpipeid), circpipetable).branchlength
        Next

        For Each actpostpipeid In actcircpipe.postpipeids
            FlowCalc(actpostpipeid, (flow * CType(pipetables.Item(actpostpipeid), circpipetable).branchlength) / branchsum)
        Next

    End Sub

End Class
