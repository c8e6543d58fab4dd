' Edits the transfer-box settings of a fitting, on top of the shared FittingUserControl behaviour.
' The auto-connect checkbox gates the manifold distance input and the series-connection checkbox.
' The series-connection checkbox in turn gates up to six connection-text rows. The type selection
' decides how many of those rows are visible. ValidatingControls checks the distance and the
' visible rows. BeforeCommit then copies the same distance, flags and row texts onto a
' TransferBox.
Option Compare Text
Option Explicit On
Option Strict Off

Imports System.ComponentModel

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports WeltaVex.DBUtils
Imports WeltaVex.Objects

Public Class TransferBoxUserControl
    Inherits FittingUserControl

#Region "Public Methods"
    ''' <summary>
    ''' Unchecking disables the distance inputs, the series checkbox and every connection row.
    ''' Checking re-enables them, but the rows only come back if the series checkbox is also
    ''' checked, because EnableSeriesConnectionsCtrls applies that gate.
    ''' </summary>
    Private Sub AutoConnectToManifoldCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AutoConnectToManifoldCheckBox.CheckedChanged
        If AutoConnectToManifoldCheckBox.Checked = False Then
            DistanceFromManifoldLabel.Enabled = False
            DistanceFromManifoldEditBox.Enabled = False
            DistanceFromManifoldmmLabel.Enabled = False
            SeriesConnectionsCheckBox.Enabled = False
            EnableSeriesConnectionsCtrls(False)
        Else
            DistanceFromManifoldLabel.Enabled = True
            DistanceFromManifoldEditBox.Enabled = True
            DistanceFromManifoldmmLabel.Enabled = True
            SeriesConnectionsCheckBox.Enabled = True
            EnableSeriesConnectionsCtrls(True)
        End If
    End Sub

    Private Sub SeriesConnectionsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SeriesConnectionsCheckBox.CheckedChanged
        EnableSeriesConnectionsCtrls(SeriesConnectionsCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' The base handler runs first, then the row visibility is recomputed from the new index.
    ''' </summary>
    Public Overrides Sub TypeIdComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TypeIdComboBox.SelectedIndexChanged
        MyBase.TypeIdComboBox_SelectedIndexChanged(sender, e)
        UpdateSeriesConneCtrls(TypeIdComboBox.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Base initialization runs first. All six row captions are set no matter how many rows the
    ''' current type shows.
    ''' </summary>
    Public Overrides Sub InitializeControls()
        MyBase.InitializeControls()

        AutoConnectToManifoldCheckBox.Text = "Manifold automatically connected"
        DistanceFromManifoldLabel.Text = "Distance from manifold"
        SeriesConnectionsCheckBox.Text = "Series connections of the circuits"
        SeriesConnections1Label.Text = "1. connection"
        SeriesConnections2Label.Text = "2. connection"
        SeriesConnections3Label.Text = "3. connection"
        SeriesConnections4Label.Text = "4. connection"
        SeriesConnections5Label.Text = "5. connection"
        SeriesConnections6Label.Text = "6. connection"
    End Sub

    Public Overrides ReadOnly Property EQFittingType As EQFittingType
        Get
            Return WeltaVex.EQFittingType.EquipmentFitting
        End Get
    End Property

    ''' <summary>
    ''' Stops at the first failure and sets an ErrorProvider message on the offending box. Base
    ''' checks run first, so their failures take precedence over anything checked here.
    ''' </summary>
    Public Overrides Function ValidatingControls() As Boolean

        Dim bRet As Boolean

        bRet = MyBase.ValidatingControls()
        If bRet = False Then Return bRet

        If AutoConnectToManifoldCheckBox.Checked = True Then
            ' The text is parsed as a number for this comparison. Empty or non-numeric text and
            ' values of zero or less reach the message.
            Dim dDistance As Double
            If Not Double.TryParse(DistanceFromManifoldEditBox.Text, dDistance) OrElse dDistance <= 0 Then
                ErrorProvider.SetError(DistanceFromManifoldEditBox, "Please set the distance from the manifold!")
                Return False
            End If
        End If

        Dim SeriesConnectionsCtrllist As New List(Of TextBox)
        SeriesConnectionsCtrllist.Add(SeriesConnections1EditBox)
        SeriesConnectionsCtrllist.Add(SeriesConnections2EditBox)
        SeriesConnectionsCtrllist.Add(SeriesConnections3EditBox)
        SeriesConnectionsCtrllist.Add(SeriesConnections4EditBox)
        SeriesConnectionsCtrllist.Add(SeriesConnections5EditBox)
        SeriesConnectionsCtrllist.Add(SeriesConnections6EditBox)

        Dim _List As New List(Of Integer)
        ' This count is SelectedIndex + 1 (index 3 gives 4). Only the rows shown, half of that as in
        ' BeforeCommit and UpdateSeriesConneCtrls, are checked.
        Dim nCircuits = TypeIdComboBox.SelectedIndex + 1
        Dim nRows As Integer = Math.Floor(nCircuits / 2)
        Dim iRow As Integer = 0
        ' Only the first nRows boxes are examined, so a hidden row that still holds text is
        ' ignored. Empty visible boxes are skipped. Example: index 4 gives nCircuits 5 and nRows
        ' 2.
        For Each Ctrl In SeriesConnectionsCtrllist
            If iRow >= nRows Then Exit For
            iRow += 1
            If Ctrl.Text.Length <> 0 Then
                ' The same _List is passed on every call, so entries gathered from earlier rows
                ' are present when later rows are checked. nCircuits is passed as the circuit
                ' count.
                bRet = TransferBox.CheckSeriesConnections(Ctrl.Text, nCircuits, _List)
                If bRet = False Then
                    ErrorProvider.SetError(Ctrl, "Incorrect or duplicated parameters. Use one of the following separators: ',' ';' '+' '_' '-' ':'")
                    Return bRet
                End If
            End If
        Next

        ' The rows are checked above even when this box is off. When it is on, an empty _List
        ' after the loop, as when every visible row is blank, fails with the message placed on the
        ' first box.
        If SeriesConnectionsCheckBox.Checked = True Then
            If _List.Count = 0 Then
                ErrorProvider.SetError(SeriesConnections1EditBox, "Incorrect or duplicated parameters. Use one of the following separators: ',' ';' '+' '_' '-' ':'")
                Return False
            End If
        End If

        Return True

    End Function
#End Region

#Region "Objekum kezeles - overrides"
    Protected Overrides Sub InitializeObject(obj As NonPipe)
    End Sub

    ''' <summary>
    ''' The base commit runs first. Only TransferBox objects receive the fields below; any other
    ''' NonPipe is left as the base method leaves it.
    ''' </summary>
    Public Overrides Sub BeforeCommit(obj As NonPipe)
        MyBase.BeforeCommit(obj)

        If TypeOf obj Is TransferBox Then
            Dim _TransferBox = DirectCast(obj, TransferBox)

            If AutoConnectToManifoldCheckBox.Checked = True Then
                ' The text is assigned to the property through implicit conversion, which Option
                ' Strict Off allows. ValidatingControls rejects text that does not parse to a
                ' positive number while this checkbox is checked.
                _TransferBox.DistanceFromManifold = DistanceFromManifoldEditBox.Text
            Else
                _TransferBox.DistanceFromManifold = 0
            End If
            _TransferBox.AutoManifoldConnection = AutoConnectToManifoldCheckBox.Checked
            _TransferBox.UseSeriesConnectionOfCircuits = SeriesConnectionsCheckBox.Checked

            Dim SeriesConnectionsCtrllist As New List(Of TextBox)
            SeriesConnectionsCtrllist.Add(SeriesConnections1EditBox)
            SeriesConnectionsCtrllist.Add(SeriesConnections2EditBox)
            SeriesConnectionsCtrllist.Add(SeriesConnections3EditBox)
            SeriesConnectionsCtrllist.Add(SeriesConnections4EditBox)
            SeriesConnectionsCtrllist.Add(SeriesConnections5EditBox)
            SeriesConnectionsCtrllist.Add(SeriesConnections6EditBox)

            ' This matches the visible row count. Example: index 5 gives (6)/2 = 3 strings, taken
            ' from the first three boxes. Index 0 or -1 gives 0, so strParams(-1) is an empty
            ' array and FillSeriesConnectionOfCircuits receives no strings. Texts are copied even
            ' when the series checkbox is unchecked, and blank boxes yield empty strings.
            Dim nCircuits As Integer = Math.Floor((TypeIdComboBox.SelectedIndex + 1) / 2)
            Dim i As Integer = 0
            Dim strParams(nCircuits - 1) As String

            For Each Ctrl In SeriesConnectionsCtrllist
                If (i >= strParams.Length) Then Exit For
                strParams(i) = Ctrl.Text
                i += 1
            Next
            _TransferBox.FillSeriesConnectionOfCircuits(strParams)
        End If
    End Sub
#End Region

#Region "Ctrl Enable/Disable"
    ''' <summary>
    ''' Enabling only takes effect when the series checkbox is checked as well, while disabling
    ''' always applies. Both checkbox handlers route through here.
    ''' </summary>
    Public Sub EnableSeriesConnectionsCtrls(bEnable As Boolean)
        If bEnable = True Then
            If SeriesConnectionsCheckBox.Checked = True Then
                EnableSeriesConnCtrls(bEnable)
            Else
                EnableSeriesConnCtrls(False)
            End If
        Else
            EnableSeriesConnCtrls(bEnable)
        End If
    End Sub

    ''' <summary>
    ''' All six rows are set regardless of which are visible, so the enabled state and the
    ''' visibility handled by UpdateSeriesConneCtrls stay independent of each other.
    ''' </summary>
    Public Sub EnableSeriesConnCtrls(bEnable As Boolean)
        SeriesConnections1Label.Enabled = bEnable
        SeriesConnections2Label.Enabled = bEnable
        SeriesConnections3Label.Enabled = bEnable
        SeriesConnections4Label.Enabled = bEnable
        SeriesConnections5Label.Enabled = bEnable
        SeriesConnections6Label.Enabled = bEnable
        SeriesConnections1EditBox.Enabled = bEnable
        SeriesConnections2EditBox.Enabled = bEnable
        SeriesConnections3EditBox.Enabled = bEnable
        SeriesConnections4EditBox.Enabled = bEnable
        SeriesConnections5EditBox.Enabled = bEnable
        SeriesConnections6EditBox.Enabled = bEnable
    End Sub
#End Region

#Region "Visible Elements - Update"
    ''' <summary>
    ''' Rows shown are floor((index + 1) / 2), capped at six by the list length. Example: index 3
    ''' gives 2 rows. Index 0 or no selection (-1) gives 0 rows.
    ''' </summary>
    Public Sub UpdateSeriesConneCtrls(SelectedTypeIdIndex As Integer)

        Dim nCircuits As Integer = Math.Floor((SelectedTypeIdIndex + 1) / 2)

        Dim Labellist As New List(Of Label)
        Labellist.Add(SeriesConnections1Label)
        Labellist.Add(SeriesConnections2Label)
        Labellist.Add(SeriesConnections3Label)
        Labellist.Add(SeriesConnections4Label)
        Labellist.Add(SeriesConnections5Label)
        Labellist.Add(SeriesConnections6Label)

        Dim ctrllist As New List(Of TextBox)
        ctrllist.Add(SeriesConnections1EditBox)
        ctrllist.Add(SeriesConnections2EditBox)
        ctrllist.Add(SeriesConnections3EditBox)
        ctrllist.Add(SeriesConnections4EditBox)
        ctrllist.Add(SeriesConnections5EditBox)
        ctrllist.Add(SeriesConnections6EditBox)

        For i As Integer = 0 To ctrllist.Count - 1
            If i < nCircuits Then
                Labellist(i).Show()
                ctrllist(i).Show()
            Else
                Labellist(i).Hide()
                ctrllist(i).Hide()
            End If
        Next

        ' With no visible row the series checkbox is hidden. Its checked state is not changed
        ' here, so BeforeCommit still reads it.
        If nCircuits = 0 Then
            SeriesConnectionsCheckBox.Hide()
        Else
            SeriesConnectionsCheckBox.Show()
        End If

    End Sub

#End Region

    Private Sub MainPanel_Paint(sender As Object, e As PaintEventArgs) Handles MainPanel.Paint

    End Sub
End Class
