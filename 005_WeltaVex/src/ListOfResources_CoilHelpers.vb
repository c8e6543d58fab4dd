' Works out how many coils a pipe run needs for each coil size, and how a length is cut into stock
' pieces shorter than 15. CalculateCoilPieces builds one coil-count text per coil size and keeps
' either the one for the longest size (found by getCoilType) or, for a split run, all of them.
' getSorterPipesNrFromList produces the list of short-piece indices and the index of the longest
' short piece, the inputs that isFromOnePiece and cutToPiecesRecursive take. Those two record
' their results in nrAndPiece, keyed by piece index.
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Public Class ListOfResources_CoilHelpers
    Public Shared Sub CalculateCoilPieces(dSummLength As Double, PipeTypeIds As ArrayList, dCoilUnitLenghts As ArrayList, ByRef arrCoilPieces As ArrayList, ByRef coilIndex As Integer)
        Dim llct As New ArrayList 'длины кратные габаритам бунтов 
        Dim text As String 'Запись, для ссылки: Количество бунтов + 1 или целое число бунтов (1,2,..)
        Dim nIntPart As Integer 'Целое количество бунтов
        Dim nSummLength As Double
        Dim bDoubleCoil As Boolean = False
        ' The output list is emptied first, so only this call's texts are returned.
        arrCoilPieces.Clear()
        If dCoilUnitLenghts.Count = 2 Then
            If PipeTypeIds.Count = 2 Then
                Dim sTypeId As String = PipeTypeIds(0).ToString
                Dim sUgValue As String = "-50-I-"
                Dim pos As Integer = sTypeId.IndexOf(sUgValue)
                ' A split only happens with exactly two coil sizes, two type ids and the marker
                ' found after position 0 of the first id; the run is then halved.
                If pos > 0 Then
                    nSummLength = dSummLength / 2
                    bDoubleCoil = True
                Else
                    nSummLength = dSummLength
                End If
            Else
                nSummLength = dSummLength
            End If
        Else
            nSummLength = dSummLength
        End If
        ' расчет количества бунтов с учетом длины участка и габаритов бунтов (с добавкой)
        For Each dCoilUnitLenght In dCoilUnitLenghts
            If CInt(dCoilUnitLenght) = 0 Then
                llct.Add("0")
            ElseIf CInt(dCoilUnitLenght) > 0 Then
                Dim lenght As Integer = CInt(dCoilUnitLenght)
                ' Example: 250 over size 100 gives 2; 250 is more than 200, so the text is "2+1".
                ' Over size 200 it gives "1+1".
                nIntPart = Truncate(Floor(nSummLength / lenght))
                If nSummLength <= nIntPart * lenght Then
                    text = String.Format("{0}", nIntPart)
                Else
                    text = String.Format("{0}+1", nIntPart)
                End If

                ' A run shorter than one coil would read "0+1"; it is written as plain "1".
                If text.Equals("0+1") Then
                    text = "1"
                End If

                ' Sizes that convert to a negative integer add no entry, so the list can be
                ' shorter than dCoilUnitLenghts.
                llct.Add(text)
            End If
        Next
        If Not bDoubleCoil Then
            ' Uses the full length even though the halving branch was not taken. On the split path
            ' coilIndex keeps the caller's value.
            coilIndex = getCoilType(dSummLength, Nothing, dCoilUnitLenghts)
            arrCoilPieces.Add(llct(coilIndex))
        Else
            arrCoilPieces.AddRange(llct)
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the largest length, taking the first one on ties, and returns 0 for an
    ''' empty list. An entry that does not parse counts as 0.
    ''' </summary>
    Public Shared Function getCoilType(summLength As Double, ByVal typeIds As ArrayList, ByVal lenghts As ArrayList) As Integer
        Dim maxLenghtNr, pieceLenght, sumLenght As Integer
        For nichk = 0 To lenghts.Count - 1
            Int32.TryParse(lenghts(maxLenghtNr).ToString(), pieceLenght)
            Int32.TryParse(lenghts(nichk).ToString(), sumLenght)
            If sumLenght > pieceLenght Then
                maxLenghtNr = nichk
            End If
        Next
        Return maxLenghtNr
    End Function

    Public Shared Function isFromOnePiece(ByVal lenghts As ArrayList, ByVal nrOfPiecesShorterThan15 As ArrayList, ByRef nrAndPiece As Hashtable, ByVal nrMaxLengthShorterThan15 As Integer, ByRef currentLenght As Double) As Boolean
        Dim sumLenght = 0
        Dim nrChange As Integer = -1
        sumLenght = lenghts(nrMaxLengthShorterThan15)
        ' Only a length that fits within the longest short piece can come from one piece. The
        ' shortest short piece that still holds it is chosen. Ties keep the earlier pick because
        ' the comparison is strict.
        If currentLenght <= sumLenght Then
            nrChange = nrMaxLengthShorterThan15
            For n = 0 To nrOfPiecesShorterThan15.Count - 1
                Dim nr As Integer = nrOfPiecesShorterThan15(n)
                If currentLenght <= CType(lenghts(nr), Integer) AndAlso CType(lenghts(nr), Integer) < CType(lenghts(nrChange), Integer) Then
                    nrChange = nrOfPiecesShorterThan15(n)
                End If
            Next
        End If

        If nrChange <> -1 Then
            If nrAndPiece.ContainsKey(nrChange) Then
                ' Records the actual length rather than the piece size. currentLenght itself is
                ' left unchanged.
                CType(nrAndPiece(nrChange), ListOfResources_SumPiecesAndSumLength).Append(1, currentLenght)
            Else
                nrAndPiece.Add(nrChange, New ListOfResources_SumPiecesAndSumLength(1, currentLenght))
            End If
            Return True
        End If
        Return False
    End Function
    Public Shared Sub cutToPiecesRecursive(ByRef p_fittings As Dictionary(Of String, Dictionary(Of String, Integer)), ByRef p_fittings_data As Dictionary(Of String, List(Of String)), ByVal lenghts As ArrayList, ByVal nrOfPiecesShorterThan15 As ArrayList, ByRef nrAndPiece As Hashtable, ByVal nrMaxLengthShorterThan15 As Integer, ByRef currentLenght As Double, psr As PipeSystemReplacer, floorh As Boolean, Optional needfitting As Boolean = True)
        If currentLenght = 0 Then
            Exit Sub
        End If
        ' if the longest short piece fits into the current lenght
        If CType(lenghts(nrMaxLengthShorterThan15), Integer) <= currentLenght Then
            Dim pLen As Integer = lenghts(nrMaxLengthShorterThan15)
            currentLenght = currentLenght - pLen
            If nrAndPiece.ContainsKey(nrMaxLengthShorterThan15) Then
                CType(nrAndPiece(nrMaxLengthShorterThan15), ListOfResources_SumPiecesAndSumLength).Append(1, pLen)
            Else
                nrAndPiece.Add(nrMaxLengthShorterThan15, New ListOfResources_SumPiecesAndSumLength(1, pLen))
            End If
        Else
            ' Here the remainder is below the longest short piece, so at least that piece holds
            ' it. The shortest one that holds it is picked, so the 3 left over in the example
            ' takes the 3-piece.
            Dim nrChange As Integer = nrMaxLengthShorterThan15
            For n = 0 To nrOfPiecesShorterThan15.Count - 1
                Dim nr As Integer = nrOfPiecesShorterThan15(n)
                If currentLenght <= CType(lenghts(nr), Integer) AndAlso CType(lenghts(nr), Integer) < CType(lenghts(nrChange), Integer) Then
                    nrChange = nrOfPiecesShorterThan15(n)
                End If
            Next
            Dim Lenght As Integer = lenghts(nrChange)
            currentLenght = currentLenght - Lenght
            If nrAndPiece.ContainsKey(nrChange) Then
                CType(nrAndPiece(nrChange), ListOfResources_SumPiecesAndSumLength).Append(1, Lenght)
            Else
                nrAndPiece.Add(nrChange, New ListOfResources_SumPiecesAndSumLength(1, Lenght))
            End If
        End If
        ' An oversized last piece leaves a negative remainder, clamped to 0 so recursion stops.
        If currentLenght < 0 Then
            currentLenght = 0
        End If
        If currentLenght > 0 Then
            If Not floorh Then
                ' Each extra cut adds one coupling, unless floorh is set or needfitting is False.
                ' The example gives two couplings.
                If needfitting Then
                    ListOfResources_PipeHelpers.CouplingToLongPipe(p_fittings, p_fittings_data, psr)
                End If
            End If
            ' Recursion depth equals the number of pieces cut.
            cutToPiecesRecursive(p_fittings, p_fittings_data, lenghts, nrOfPiecesShorterThan15, nrAndPiece, nrMaxLengthShorterThan15, currentLenght, psr, floorh, needfitting)
        End If
    End Sub

    Public Shared Function getSorterPipesNrFromList(ByVal lenghts As ArrayList, ByVal nrOfPiecesShorterThan15 As ArrayList, ByRef nrMAxLength As Integer) As Boolean
        For nr = 0 To lenghts.Count - 1
            ' Indices are appended to the caller's list, which is not cleared here.
            If CType(lenghts(nr), Integer) < 15 Then
                nrOfPiecesShorterThan15.Add(nr)
                ' nrMAxLength should come in as -1 to accept the first short piece
                ' unconditionally.
                If nrMAxLength = -1 OrElse CType(lenghts(nrMAxLength), Integer) < CType(lenghts(nr), Integer) Then
                    nrMAxLength = nr
                End If
            End If
        Next
        ' The count includes any entries already in the list.
        Return nrOfPiecesShorterThan15.Count <> 0 'Если найден хотя бы один, то True
    End Function

    Public Shared Function existsLongerThan15(ByVal lenghts As ArrayList) As Boolean
        For Each ln In lenghts
            ' 15 itself counts as long here, matching the strict "< 15" test used for short
            ' pieces.
            If CType(ln, Integer) >= 15 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Check pipe lengths: if none is shorter than 15 then return True, else False.
    ''' </summary>
    ''' <returns>Return True if no pipe length is shorter than 15 else False</returns>
    Public Shared Function isMinLongerThan15(ByVal lenghts As ArrayList) As Boolean
        ' An empty list returns True.
        For Each ln In lenghts
            If CType(ln, Integer) < 15 Then
                Return False
            End If
        Next
        Return True
    End Function
   
End Class
