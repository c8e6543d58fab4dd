' Extends the floor heating manifold into a transfer box with connection settings and user-defined
' series connections of its circuits. Series connections are kept as one stored string: cells
' joined by '*', each cell listing circuit numbers separated by one of the accepted separators.
' The SeriesConnectionOfCircuits setter checks every cell with CheckSeriesConnections and then
' flattens the cells through FillSeriesConnectionOfCircuits. GetSeriesConnectionCircuits later
' splits the string again and parses each cell into integer indexes with
' GetSeriesConnectionIndexesOfCircuits. SetValue restores the stored fields by property name.
Option Compare Text
#If ARDUCAD Then
Imports Com.ArduCAD.Services
#Else
Imports Autodesk.AutoCAD.Runtime
#End If

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports WeltaVex.Database.Table.Index

Namespace Objects
    Public Class TransferBox
        Inherits FloorHeatingManifold

        ''' <summary>
        ''' Backs AutoManifoldConnection; InitVariables sets it to True.
        ''' </summary>
        Private m_bAutoConnectedToManifold As Boolean

        Private m_dDistanceFromManifold As Double

        ''' <summary>
        ''' Cells joined by m_charSerConnOfCircSep; a cell left empty is written as a single space
        ''' so that cell positions survive a split.
        ''' </summary>
        Private m_strSeriesConnectionOfCircuits As String
        Private m_bUseSeriesConnectionOfCircuits As Boolean
        ''' <summary>
        ''' '*' is not one of the accepted index separators, so splitting on it never cuts through a
        ''' cell.
        ''' </summary>
        Private m_charSerConnOfCircSep As Char
        Public Sub New()
            MyBase.New()
            InitVariables()
        End Sub
        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
            InitVariables()
        End Sub
        Public Overrides ReadOnly Property TableName As String
            Get
                Return "TransferBox"
            End Get
        End Property
        <WrapperProperty(Category:="Connection",
           Name:="Automatic connection to floor heating manifold", Store:=True)>
        Public Property AutoManifoldConnection() As Boolean
            Get
                Return m_bAutoConnectedToManifold
            End Get
            Set(ByVal value As Boolean)
                m_bAutoConnectedToManifold = value
            End Set
        End Property
        <WrapperProperty(Category:="Connection",
          Name:="Distance from floor heating manifold", Store:=True)>
        Public Property DistanceFromManifold() As Double
            Get
                Return m_dDistanceFromManifold
            End Get
            Set(ByVal value As Double)
                m_dDistanceFromManifold = value
            End Set
        End Property
        <WrapperProperty(Category:="Connection",
          Name:="Series connections of the circuits", Store:=True)>
        Public Property UseSeriesConnectionOfCircuits() As Boolean
            Get
                Return m_bUseSeriesConnectionOfCircuits
            End Get
            Set(ByVal value As Boolean)
                m_bUseSeriesConnectionOfCircuits = value
            End Set
        End Property
        <WrapperProperty(Visible:=False, Store:=True)>
        Public Property SeriesConnectionIndexesOfCircuits() As String
            Get
                Return m_strSeriesConnectionOfCircuits
            End Get
            Set(ByVal value As String)
                m_strSeriesConnectionOfCircuits = value
            End Set
        End Property
        ''' <summary>
        ''' Not stored itself. It exposes the stored string as an array of cells and writes edits
        ''' back into that string.
        ''' </summary>
        <WrapperProperty(Name:="Series connections of the circuits", Category:="Connection",
         Description:="Connections of entity", Store:=False)>
        Public Property SeriesConnectionOfCircuits() As String()
            Get
                If String.IsNullOrEmpty(m_strSeriesConnectionOfCircuits) Then
                    ' A missing string is initialised, which also resets UseSeriesConnectionOfCircuits
                    ' to False as a side effect of reading.
                    If m_strSeriesConnectionOfCircuits Is Nothing Then InitVariablesSeriesConnections() 'init local variables (SeriesConnectionIndexes may be empty!)

                    If m_Connections.Count > 0 Then
                        ' Two rows and four connections per cell are assumed, so 16 connections
                        ' give 16 / 4 / 2 = 2 empty cells.
                        Dim nCountOfCells As Integer = Math.Floor(m_Connections.Count / 4 / 2) 'TransferBoxes have 2 Rows and n Columns!
                        Dim str As String() = New String(nCountOfCells - 1) {}
                        For nRowIndex = 0 To str.Count - 1
                            str(nRowIndex) = ""
                        Next ' Size the arraylist
                        ' Writes the empty cells back at once, so the stored string is no longer
                        ' empty on the next read.
                        Call FillSeriesConnectionOfCircuits(str)
                        Return str
                    End If
                End If
                ' With no connections and an empty string, this yields one empty cell.
                Return m_strSeriesConnectionOfCircuits.Split(m_charSerConnOfCircSep)
            End Get
            Set(ByVal value As String())
                Dim bSucceeded As Boolean = False
                Dim lstCircuitIndexes As New List(Of Integer)
                ' Highest circuit number allowed; for example, 16 connections allow circuits 1 to
                ' 4.
                Dim nMaxCircuitNumber As Integer = CInt(ConnectionCount / 4) 'Transferbox has 2 Rows and n Columns!
                ' lstCircuitIndexes is shared across cells, so a circuit used in two cells counts
                ' as a duplicate. Cells of one character or less are not checked.
                For Each str As String In value
                    If str.Length > 1 Then
                        bSucceeded = CheckSeriesConnections(str, nMaxCircuitNumber, lstCircuitIndexes)
                        If bSucceeded = False Then
                            MessageBox.Show("Incorrect or duplicated parameters. Use one of the following separators: ',' ';' '+' '_' '-' ':'", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit For
                        End If
                    End If
                Next

                ' If every cell was skipped or one failed, bSucceeded is False and the stored
                ' string is left as it was.
                If bSucceeded = False Then
                Else
                    Call FillSeriesConnectionOfCircuits(value)
                End If
            End Set
        End Property
        Protected Sub InitVariables()
            m_bAutoConnectedToManifold = True
            m_dDistanceFromManifold = 0

            InitVariablesSeriesConnections()
        End Sub
        ''' <summary>
        ''' Clears only the series connection state; the SeriesConnectionOfCircuits getter calls it
        ''' when the string is Nothing.
        ''' </summary>
        Protected Sub InitVariablesSeriesConnections()
            m_bUseSeriesConnectionOfCircuits = False
            m_strSeriesConnectionOfCircuits = ""
            m_charSerConnOfCircSep = "*"c
        End Sub
        ''' <summary>
        ''' Uses the first separator, in FillValidSeparators order, that actually splits the cell.
        ''' "1, 2" splits on ',' into {1, 2}. A cell with no separator, such as "3", returns the
        ''' initial {0}. Blank pieces are skipped, so "1,,2" leaves a trailing 0: {1, 2, 0}.
        ''' </summary>
        Protected Function GetSeriesConnectionIndexesOfCircuits(ByVal strConnections As String) As Integer()
            Dim lstCharSeperators As New List(Of Char)
            lstCharSeperators = FillValidSeparators()

            Dim arrSerConnIndex As Integer()
            ReDim arrSerConnIndex(0)

            For Each c As Char In lstCharSeperators
                Dim split_str() As String = strConnections.Split(c)
                If Not split_str.Length = 1 Then
                    ReDim arrSerConnIndex(split_str.Length - 1)
                    Dim nCount As Integer = 0
                    For Each s As String In split_str
                        s = Trim(s)
                        If Not s = "" Then
                            arrSerConnIndex(nCount) = s
                            nCount += 1
                        End If
                    Next
                    Return arrSerConnIndex
                End If
            Next
            Return arrSerConnIndex
        End Function

        ''' <summary>
        ''' The order matters: space comes last, so "1, 2" is split on the comma and the spaces are
        ''' trimmed away.
        ''' </summary>
        Protected Shared Function FillValidSeparators() As List(Of Char)
            Dim lstSep As New List(Of Char)
            lstSep.Add(",")
            lstSep.Add(";")
            lstSep.Add("+")
            lstSep.Add("_")
            lstSep.Add("-")
            lstSep.Add(":")
            lstSep.Add(" ")
            Return lstSep
        End Function

        ''' <summary>
        ''' Treats the list as two halves of equal length and maps an index to the same position in
        ''' the other half; with 8 entries, 1 maps to 5 and 6 maps to 2.
        ''' </summary>
        Public Sub GetOppositeConnection(ByVal lstConnRep As List(Of ConnectionReplacer), ByVal ConncectionIndex As Integer, ByRef OppositeConRep As ConnectionReplacer)
            If ConncectionIndex < lstConnRep.Count / 2 Then
                OppositeConRep = lstConnRep.ElementAt(ConncectionIndex + lstConnRep.Count / 2)
            Else
                OppositeConRep = lstConnRep.ElementAt(ConncectionIndex - lstConnRep.Count / 2)
            End If
        End Sub

        ''' <summary>
        ''' Returns True only if the cell splits on some separator and every non-empty piece is a
        ''' whole number from 1 to nMaxCircuitNumber that is not yet in lstCircuitIndexes. Accepted
        ''' numbers are appended to that list; for example, "1;3" with a maximum of 4 adds 1 and 3.
        ''' </summary>
        Public Shared Function CheckSeriesConnections(ByVal strConnections As String, ByVal nMaxCircuitNumber As Integer, ByRef lstCircuitIndexes As List(Of Integer)) As Boolean
            Dim lstCharSeperators As New List(Of Char)
            lstCharSeperators = FillValidSeparators()

            If strConnections.Length = 0 Or nMaxCircuitNumber <= 0 Then Return False

            'Eliminate special characters
            strConnections = Trim(strConnections)
            ' Collapsing runs of spaces keeps a space-separated cell such as "1   2" from
            ' producing empty pieces.
            strConnections = Regex.Replace(strConnections, " {2,}", " ")

            Dim bSuccedded As Boolean = False

            For Each c As Char In lstCharSeperators
                Dim split_str() As String = strConnections.Split(c)
                If Not split_str.Length = 1 Then
                    For Each s As String In split_str
                        If Not s = "" Then
                            s = Trim(s)
                            bSuccedded = True
                            Dim bNumericvalue As Boolean = IsNumeric(s)
                            If bNumericvalue Then
                                Dim nIndex As Integer = CInt(s)
                                If nIndex <= 0 Then Return False
                                If nIndex > nMaxCircuitNumber Then Return False
                                'Check for duplicated CircuitNumbers
                                Dim x As Integer = lstCircuitIndexes.Find(Function(value) value = nIndex)
                                If x > 0 Then Return False
                                lstCircuitIndexes.Add(nIndex)
                            Else
                                Return False
                            End If
                        End If
                    Next
                    ' Only the first separator that splits the cell is used; other separators in
                    ' the remaining pieces then make IsNumeric fail.
                    If bSuccedded Then
                        Exit For
                    End If
                End If
            Next

            If bSuccedded = False Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Rebuilds the stored string from scratch. {"1,2", "", "3  4"} becomes "1,2* *3 4", and
        ''' empty cells become a space placeholder.
        ''' </summary>
        Public Sub FillSeriesConnectionOfCircuits(ByVal arrstrSerConCirc As String())
            m_strSeriesConnectionOfCircuits = ""
            For Each s In arrstrSerConCirc
                If m_strSeriesConnectionOfCircuits.Length > 0 Then
                    m_strSeriesConnectionOfCircuits = m_strSeriesConnectionOfCircuits & m_charSerConnOfCircSep
                End If
                If s.Length > 0 Then
                    Dim str As String = Trim(s)
                    str = Regex.Replace(str, " {2,}", " ")
                    m_strSeriesConnectionOfCircuits = m_strSeriesConnectionOfCircuits & str
                Else
                    m_strSeriesConnectionOfCircuits = m_strSeriesConnectionOfCircuits & " "
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the index arrays of cells whose parsed indexes are all above 0. Placeholder
        ''' cells parse to {0, 0}, and single-number cells parse to {0}, so neither is returned.
        ''' </summary>
        Public Function GetSeriesConnectionCircuits() As List(Of Integer())
            Dim lstSerConnCircuits As New List(Of Integer())
            Dim arrConnections() As String = m_strSeriesConnectionOfCircuits.Split(m_charSerConnOfCircSep)
            Dim arrSerConnIndex As Integer() = Nothing
            Dim bValidEntry As Boolean = False

            For Each strEstablishedConnection As String In arrConnections
                arrSerConnIndex = GetSeriesConnectionIndexesOfCircuits(strEstablishedConnection)

                'Check for valid entitys (ignore empty cells)
                bValidEntry = False
                For Each entry In arrSerConnIndex
                    If entry > 0 Then
                        bValidEntry = True
                    Else
                        bValidEntry = False
                        Exit For
                    End If
                Next

                If bValidEntry = True Then
                    lstSerConnCircuits.Add(arrSerConnIndex)
                End If
            Next
            Return lstSerConnCircuits
        End Function
        ''' <summary>
        ''' Restores the four stored properties by name after the base class handles its own names;
        ''' each value is converted implicitly to the field's type.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)

            If name.Equals("AutoManifoldConnection") Then
                m_bAutoConnectedToManifold = value
            End If

            If name.Equals("DistanceFromManifold") Then
                m_dDistanceFromManifold = value
            End If

            If name.Equals("UseSeriesConnectionOfCircuits") Then
                m_bUseSeriesConnectionOfCircuits = value
            End If
            If name.Equals("SeriesConnectionIndexesOfCircuits") Then
                m_strSeriesConnectionOfCircuits = value
            End If
        End Sub
    End Class
End Namespace
