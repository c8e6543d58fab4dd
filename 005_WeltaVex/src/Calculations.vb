' Static hydraulic helpers. Pipe friction loss, flow velocity, heat-carrying flow, valve pressure
' and fitting equivalent lengths are computed from formulas alone. The remaining methods read
' catalog tables through DatabaseManager.Instance. GetDiameters_ElseParams and GetValvePositions
' fill dictionaries supplied by the caller at most once per key and skip the database on later
' calls, so a dictionary kept across calls acts as a cache. The coupling lookups return their
' result through a ByRef type id that is empty when nothing matches. When a table is missing, the
' database-backed methods either throw "Adatbázis hiba" or turn the failure into a sentinel value
' such as -1, -2 or 0.
Option Compare Text
Imports WeltaVex.Database
Public Class Calculations
    ''' <summary>
    ''' Shared per-family caches in the shape GetDiameters_ElseParams fills. The first maps family →
    ''' outer diameter → list whose element 0 is the inner diameter. The next one maps family →
    ''' ascending list of outer diameters.
    ''' </summary>
    Public Shared family_diameter_innerdiameter_else As New Dictionary(Of Integer, Dictionary(Of Double, List(Of Double)))
    Public Shared family_diameter As New Dictionary(Of Integer, List(Of Double))

    ''' <summary>
    ''' Darcy–Weisbach loss 8·λ·L·ρ·Q²/(π²·D⁵), with the flow, the length and the diameter each
    ''' divided by 1000 before use. Pressuredrop_calc_direct therefore multiplies its metres by 1000
    ''' before calling.
    ''' </summary>
    Public Shared Function PipePressureCalc(ByVal vflow As Double, ByVal diameter As Double, ByVal length As Double, ByVal ttable As TemperatureTable) As Double
        ' λ starts at 1.0 and is refined by fixed-point iteration; the loop runs exactly five
        ' passes and never tests for convergence.
        Dim lambda As Double = 1.0
        'linear fit based on solving the formula by x in python because this is not an everyday look and feel at graphs 
        For cc As Integer = 0 To 4
            ' Colebrook–White form 1/√λ = −2·log10(k/(3.7·D) + 2.51/(Re·√λ)), with 0.0015 in the k
            ' slot. Re·√λ is built as 4·Q·√λ/(π·D·ν), using the product of the table's two
            ' viscosity values as ν. The new λ is the inverse square of the right-hand side.
            lambda = 1.0 / Math.Pow(-2 * Math.Log10(0.0015 / (3.7 * diameter) + 2.51 / (4 * (vflow / 1000) * Math.Sqrt(lambda) / (Math.PI * diameter * ttable.KinematikaiViszkozitas * ttable.DinamikaiViszkozitas))), 2.0)
        Next
        'az a ->999 az kinematikai viszkozitas itt 1 mert m2/s azaz x10*-6 ot szorozzuk azzal
        Return (length / 1000.0) * 8 * 1 * ttable.Suruseg * (vflow / 1000) * (vflow / 1000) * lambda / ((Math.PI * Math.PI) * Math.Pow((diameter / 1000.0), 5.0))
    End Function


    ''' <summary>
    ''' Flow/1000 is divided by the circular area of diameter/1000, so a flow of 0.1 with a diameter
    ''' of 20 gives 0.0001 / 3.1416e-4 ≈ 0.318. A zero diameter yields Infinity rather than an
    ''' exception.
    ''' </summary>
    Public Shared Function VelocityCalc(ByVal diameter As Double, ByVal vflow As Double) As Double
        Return (0.001 * vflow) / ((diameter / 1000.0 * (diameter / 1000.0) * Math.PI) / 4.0)
    End Function

    ''' <summary>
    ''' Volume flow [l/s] that carries power [W] between the supply and return temperatures, as
    ''' FloorHeating.Flow computes it. The industrial floor heating passes flow mode 1 (l/s).
    ''' </summary>
    Public Shared Function CalcFlow(ByVal power As Double, ByVal specificHeat As Double, ByVal supplyTemp As Double, ByVal returnTemp As Double, ByVal density As Double, ByVal flowMode As Integer) As Double
        ' Example: power 5, specificHeat 4.2, supply 50, return 40 and density 1 give 5000 / 42 ≈
        ' 119. Equal temperatures make the divisor zero, giving Infinity (NaN at zero power)
        ' instead of an exception.
        Return power * 1000 / (specificHeat * (supplyTemp - returnTemp) * density)
    End Function

    ''' <summary>
    ''' Friction loss of one register: the flow [l/s] through the inner diameter along the length
    ''' [m] shared out among the registers, as the dry and wet groups count it.
    ''' </summary>
    Public Shared Function Pressuredrop_calc_direct(ByVal flow As Double, ByVal ttable As TemperatureTable, ByVal supplyTemp As Double, ByVal returnTemp As Double, ByVal innerDiameter As Double, ByVal registerCount As Integer, ByVal length As Double) As Double
        ' The length is turned into a per-register value times 1000, and PipePressureCalc divides
        ' it by 1000 again. So 120 m over 4 registers arrives as 30000 and is used as 30; a
        ' registerCount of zero makes the length Infinity.
        Return PipePressureCalc(flow, innerDiameter, length * 1000 / registerCount, ttable)
    End Function

    ''' <summary>
    ''' Equivalent pipe lengths (zeta * D / lambda, lambda 0.025) of the fittings the material list
    ''' counts for an industrial soil heating. Key: the base line [mm], its two elbows (zeta 1.0)
    ''' and the run of two tees per register (zeta 0.5). Value: the registers [m], the branches of
    ''' those tees (zeta 1.5).
    ''' </summary>
    Public Shared Function Pressuredrop_calc_fittings_industrial_heating(ByVal baseDiameter As Double, ByVal diameter As Double, ByVal registerCount As Integer) As KeyValuePair(Of Double, Double)
        ' The key (2·1.0 + 2·n·0.5)·D_base/0.025 simplifies to (2 + n)·D_base/0.025, so base 50
        ' with 4 registers gives 6·50/0.025 = 12000. The value is 3·n·d/0.025/1000, so d = 20 with
        ' 4 registers gives 12·20/0.025/1000 = 9.6.
        Return New KeyValuePair(Of Double, Double)((2 * 1.0 + 2 * registerCount * 0.5) * baseDiameter / 0.025, 2 * registerCount * 1.5 * diameter / 0.025 / 1000)
    End Function

    ''' <summary>
    ''' Only the presence of f in mainlist is checked, yet both dictionaries receive an Add for f,
    ''' so they must always be passed as a matching pair. Each distinct outer diameter of the
    ''' family's records goes into mainlist(f). paramlist(f)(diameter) gets a single element: the
    ''' inner diameter of the first record with that diameter. Later records with the same diameter
    ''' are ignored.
    ''' </summary>
    Public Shared Sub GetDiameters_ElseParams(ByVal f As Integer, ByVal tablename As String, ByRef mainlist As Dictionary(Of Integer, List(Of Double)), ByRef paramlist As Dictionary(Of Integer, Dictionary(Of Double, List(Of Double))), Optional ByVal yo As Boolean = False, Optional ByVal grad As Boolean = False)
        If Not mainlist.ContainsKey(f) Then
            ' Both empty entries are created before the database is touched. If the table is
            ' missing and the exception below is thrown, f stays registered with empty lists and a
            ' later call does not reload it.
            paramlist.Add(f, New Dictionary(Of Double, List(Of Double)))
            mainlist.Add(f, New List(Of Double))
            Dim cpipe As Table = DatabaseManager.Instance.Item(tablename)
            If (cpipe IsNot Nothing) Then
                Dim dn As Double
                ' The family index is filtered to f, and the filtered set is walked by position
                ' with JumpRecord from 0 to RecordCount − 1.
                Dim cpindex As Table.Index = cpipe.GetIndex("family", "family")
                cpindex.SetFilter(f)
                If cpindex.FilterDataSet.RecordCount > 0 Then
                    Dim d As Integer
                    d = 0
                    While d < cpindex.FilterDataSet.RecordCount
                        cpindex.FilterDataSet.JumpRecord(d)
                        ' Outer and inner diameters both pass through
                        ' Drawing.DrawingManager.GetDiameterNum, so the dictionary keys are the
                        ' numbers it returns.
                        dn = Drawing.DrawingManager.GetDiameterNum(cpindex.FilterDataSet.Fields.FieldByName("diameter").Value)
                        If Not paramlist(f).ContainsKey(dn) Then
                            mainlist(f).Add(dn)
                            paramlist(f).Add(dn, New List(Of Double))
                            paramlist(f)(dn).Add(Drawing.DrawingManager.GetDiameterNum(cpindex.FilterDataSet.Fields.FieldByName("innerdiameter").Value))
                        End If
                        d += 1
                    End While
                End If
            Else
                Throw New Exception("Adatbázis hiba")
            End If
            ' The ascending order lets callers step between neighbouring sizes by index; CircCalc
            ' moves up and down this list when adjusting diameters.
            mainlist(f).Sort()
        End If
    End Sub

    ''' <summary>
    ''' Returns the openedvalue of the first radiatorvalve record whose typeid equals valveid. It
    ''' returns −2 when no record matches and −1 on any exception, such as a missing table. The
    ''' While body returns on its first pass, so later records are never read.
    ''' </summary>
    Public Shared Function GetOpenedValue(ByVal valveid As String) As Double
        Try
            Dim rtable As Table = DatabaseManager.Instance.Item("radiatorvalve")
            Dim addindex As Table.Index = rtable.GetIndex("typeid", "typeid")
            addindex.SetFilter(valveid)
            If addindex.FilterDataSet.RecordCount > 0 Then
                addindex.FilterDataSet.First()
                While Not addindex.FilterDataSet.Eof()
                    Return addindex.FilterDataSet.Fields.FieldByName("openedvalue").Value
                End While
            Else
                Return -2
            End If
        Catch ex As Exception
            Return -1
        End Try
        ' Reached only when the filtered set reports records but is already at Eof after First.
        Return -1
    End Function

    ''' <summary>
    ''' Caches, under valveid, a SortedDictionary keyed by 1/resistvalue with the position string as
    ''' value. Positions therefore come out in falling resistvalue order; for example, a resistvalue
    ''' of 4 becomes key 0.25.
    ''' </summary>
    Public Shared Function GetValvePositions(ByVal valveid As String, ByRef vplist As Dictionary(Of String, SortedDictionary(Of Double, String))) As Double
        ' If valveid is already present, nothing is read and the function reaches End Function,
        ' returning 0, the Double default; a successful first load returns 0 the same way. The
        ' entry is added before the lookup, so a valve whose lookup failed is not queried again.
        If Not vplist.ContainsKey(valveid) Then
            vplist.Add(valveid, New SortedDictionary(Of Double, String))

            Try
                Dim rtable As Table = DatabaseManager.Instance.Item("radiatorvalveposition")
                Dim addindex As Table.Index = rtable.GetIndex("typeid", "typeid")
                Dim d As Double
                Dim dstring As String
                addindex.SetFilter(valveid)

                If addindex.FilterDataSet.RecordCount > 0 Then
                    Dim c As Integer
                    c = 0
                    While c < addindex.FilterDataSet.RecordCount
                        addindex.FilterDataSet.JumpRecord(c)
                        d = 1 / addindex.FilterDataSet.Fields.FieldByName("resistvalue").Value
                        dstring = addindex.FilterDataSet.Fields.FieldByName("positionstring").Value
                        ' SortedDictionary.Add throws ArgumentException when two positions share a
                        ' resistvalue. The catch then returns −1, with the earlier positions
                        ' already stored.
                        vplist(valveid).Add(d, dstring)
                        c += 1
                    End While

                Else
                    ' A valve with no position records keeps an empty dictionary in vplist.
                    Return -2
                End If
            Catch ex As Exception
                Return -1
            End Try
        End If
    End Function

    ''' <summary>
    ''' The ratio flow·3.6/rvalue is squared and scaled by 100000, so flow 0.1 with rvalue 0.36
    ''' gives 1²·100000 = 100000; doubling the flow quadruples the result.
    ''' </summary>
    Public Shared Function GetValvePressure(ByVal flow As Double, ByVal rvalue As Double) As Double
        Return Math.Pow(flow * 3.6 / rvalue, 2.0F) * 100000
    End Function

    ''' <summary>
    ''' A single pass seeded with li(0) returns the largest element, or the smallest when max is
    ''' False; [3, 7, 1] gives 7 or 1. An empty list throws ArgumentOutOfRangeException at li(0).
    ''' </summary>
    Public Shared Function MaxOfAList(ByVal li As List(Of Double), Optional ByVal max As Boolean = True) As Double
        Dim temp As Double = li(0)
        For Each item In li
            'egy kicsit okoskodó
            If max = True Then
                If item > temp Then
                    temp = item
                End If
            Else
                If item < temp Then
                    temp = item
                End If

            End If
        Next
        Return temp
    End Function


    ''' <summary>
    ''' Integer counterpart of MaxOfAList, with the same seeding and the same exception on an empty
    ''' list.
    ''' </summary>
    Public Shared Function MaxOfAListI(ByVal li As List(Of Integer), Optional ByVal max As Boolean = True) As Integer
        Dim temp As Integer = li(0)
        For Each item In li
            'egy kicsit okoskodó
            If max = True Then
                If item > temp Then
                    temp = item
                End If
            Else
                If item < temp Then
                    temp = item
                End If

            End If
        Next
        Return temp
    End Function


    ''' <summary>
    ''' c0 and c1 are looked up in the connectivity table, each giving the RecordID of its last
    ''' matching record, or −1 if none. Those record numbers select lists of connector ids in
    ''' connectivity.connid. Every pair from the two lists is then tried against the coupling table,
    ''' together with family f and diameters d0 and d1. Only tid is written as output.
    ''' </summary>
    Public Shared Sub GetFitCouplings(ByVal c0 As Integer, ByVal c1 As Integer, ByVal d0 As String, ByVal d1 As String, ByVal f As Integer, ByRef tid As String, ByRef typename As String)
        'lekérdezi, hogy vajon a két csőtáj id-je azonos idshez tartozik e egy connid sorbankent, errol mindket oldalrol kell lekerdezni
        'ha egyezik, akkor a joó táj típusát adja vissza, ha a "" akkor gáz.
        Dim c0_1 As Integer = -1
        Dim c0_l As New List(Of Integer)
        Dim c1_1 As Integer = -1
        Dim c1_l As New List(Of Integer)
        'első: keressünk mindkét conn id-hez azonos id-ket
        'c0
        Dim cpipe As Table = DatabaseManager.Instance.Item("connectivity")
        If (cpipe IsNot Nothing) Then
            Dim cindex As Table.Index = cpipe.GetIndex("id", "id")
            cindex.SetFilter(c0)
            Dim i As Integer
            i = 0
            If cindex.FilterDataSet.RecordCount > 0 Then
                ' Every match is visited, but only the last RecordID is kept.
                While i < cindex.FilterDataSet.RecordCount
                    cindex.FilterDataSet.JumpRecord(i)
                    c0_1 = cindex.FilterDataSet.Fields.RecordID
                    i += 1
                End While
            End If
            'c1
            cindex = cpipe.GetIndex("id", "id")
            cindex.SetFilter(c1)
            If cindex.FilterDataSet.RecordCount > 0 Then
                i = 0
                While i < cindex.FilterDataSet.RecordCount
                    cindex.FilterDataSet.JumpRecord(i)
                    c1_1 = cindex.FilterDataSet.Fields.RecordID
                    i += 1
                End While
            End If
        Else
            Throw New Exception("Adatbázis hiba")
        End If
        cpipe = DatabaseManager.Instance.Item("connectivity.connid")
        If (cpipe IsNot Nothing) Then
            Dim cindex As Table.Index = cpipe.GetIndex("rec_no", "rec_no")
            cindex.SetFilter(c0_1)
            If cindex.FilterDataSet.RecordCount > 0 Then
                cindex.FilterDataSet.First()
                While Not cindex.FilterDataSet.Eof()
                    c0_l.Add(cindex.FilterDataSet.Fields.FieldByName("id").Value)
                    cindex.FilterDataSet.Next()
                End While
            End If

            cindex = cpipe.GetIndex("rec_no", "rec_no")
            cindex.SetFilter(c1_1)
            If cindex.FilterDataSet.RecordCount > 0 Then
                cindex.FilterDataSet.First()
                While Not cindex.FilterDataSet.Eof()
                    c1_l.Add(cindex.FilterDataSet.Fields.FieldByName("id").Value)
                    cindex.FilterDataSet.Next()
                End While
            End If

        Else
            Throw New Exception("Adatbázis hiba")
        End If

        'Ha itt nem vetett el minket az élet, akkor van közös pont
        tid = ""
        For Each item In c0_l
            For Each itm In c1_l
                'ugy rakjuk össze a hatteret hogy az id-f-d0-d1 és a max atmero legyen az kulcs
                '7-0-SPU-65--
                'második sor 7-0-sp-20-40
                cpipe = DatabaseManager.Instance.Item("coupling")
                If (cpipe IsNot Nothing) Then
                    ' The diameters are matched only in the given order; unlike
                    ' GetFitCouplingsByDiamsAndFamily, no swapped-diameter retry is made.
                    Dim cindex As Table.Index = cpipe.GetIndex("family_connectivity0_connectivity1_diameter0_diameter1", "family", "connectivity0", "connectivity1", "diameter0", "diameter1")
                    cindex.SetFilter(f, item.ToString(), itm.ToString(), d0, d1)
                    If cindex.FilterDataSet.RecordCount > 0 Then
                        cindex.FilterDataSet.First()
                        While Not cindex.FilterDataSet.Eof()
                            tid = cindex.FilterDataSet.Fields.FieldByName("typeid").Value
                            ' For families other than gaspipemonoabsz, the first non-empty typeid
                            ' is accepted. For gaspipemonoabsz, only an id starting with RP-M ends
                            ' the scan, and other ids are passed over while reading continues.
                            If tid <> "" Then
                                'megnézzük hogy egy mono absz-e vagy ers no majd
                                If f <> ComponentFamily.gaspipemonoabsz Then
                                    Exit While
                                Else
                                    If tid.StartsWith("RP-M") Then
                                        Exit While
                                    End If
                                End If
                            End If
                            cindex.FilterDataSet.Next()
                        End While
                    End If
                Else
                    Throw New Exception("Adatbázis hiba")
                End If
                'kishack do not like
                If tid <> "" Then
                    'megnézzük hogy egy mono absz-e vagy ers no majd
                    If f <> ComponentFamily.gaspipemonoabsz Then
                        ' Exit For here leaves only the inner pair loop; the identical test after
                        ' it then leaves the outer loop. For gaspipemonoabsz an RP-M id exits the
                        ' Sub at once. Any other id keeps the search going and is what the caller
                        ' receives if no RP-M id turns up.
                        Exit For
                    Else
                        If tid.StartsWith("RP-M") Then
                            Exit Sub
                        End If
                    End If
                End If
            Next
            If tid <> "" Then
                'megnézzük hogy egy mono absz-e vagy ers no majd
                If f <> ComponentFamily.gaspipemonoabsz Then
                    Exit For
                Else
                    If tid.StartsWith("RP-M") Then
                        Exit Sub
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Takes the first non-empty typeid for family f with diameters (d0, d1). Only if none is found
    ''' does it retry with the diameters swapped, so a coupling stored as (d1, d0) also matches. tid
    ''' is empty when neither order has one.
    ''' </summary>
    Public Shared Sub GetFitCouplingsByDiamsAndFamily(ByVal d0 As String, ByVal d1 As String, ByVal f As Integer, ByRef tid As String)
        tid = ""
        Dim cpipe As Table = DatabaseManager.Instance.Item("coupling")
        Dim cindex As Table.Index
        If (cpipe IsNot Nothing) Then
            cindex = cpipe.GetIndex("family_diameter0_diameter1", "family", "diameter0", "diameter1")
            cindex.SetFilter(f, d0, d1)
            If cindex.FilterDataSet.RecordCount > 0 Then
                cindex.FilterDataSet.First()
                While Not cindex.FilterDataSet.Eof()
                    tid = cindex.FilterDataSet.Fields.FieldByName("typeid").Value
                    If tid <> "" Then
                        Exit While
                    End If
                    cindex.FilterDataSet.Next()
                End While
            End If
        Else
            ' A missing coupling table throws here, before the swapped lookup can run.
            Throw New Exception("Adatbázis hiba")
        End If
        If tid = "" Then
            'reverse
            cindex = cpipe.GetIndex("family_diameter0_diameter1", "family", "diameter0", "diameter1")
            cindex.SetFilter(f, d1, d0)
            If cindex.FilterDataSet.RecordCount > 0 Then
                cindex.FilterDataSet.First()
                While Not cindex.FilterDataSet.Eof()
                    tid = cindex.FilterDataSet.Fields.FieldByName("typeid").Value
                    If tid <> "" Then
                        Exit While
                    End If
                    cindex.FilterDataSet.Next()
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the degree field of the siting record with this id: 180 gives 35, 135 or 225 gives 25,
    ''' and 90 or 270 gives 12.5. Any other degree, a missing record or any exception gives 0.
    ''' </summary>
    Public Shared Function GetSitingSunValue(ByVal id As Integer) As Double
        Try
            Dim cpipe As Table = DatabaseManager.Instance.Item("siting")
            Dim cindex As Table.Index = cpipe.GetIndex("id", "id")
            cindex.SetFilter(id)
            If cindex.FilterDataSet.RecordCount > 0 Then
                Dim degree As Integer
                Dim facade As Double = 0
                degree = cindex.FilterDataSet.Fields.FieldByNameLang("degree").Value
                If degree = 180 Then
                    facade = 35.0
                ElseIf degree = 135 Or degree = 225 Then
                    facade = 25.0
                ElseIf degree = 90 Or degree = 270 Then
                    facade = 12.5
                End If

                Return facade
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Class
