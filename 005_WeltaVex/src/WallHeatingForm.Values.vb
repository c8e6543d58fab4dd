' Exposes the form's input controls as typed properties, so callers read and write settings
' without touching the combo boxes, check boxes or text boxes themselves. Combo-backed values go
' through FormSupport helpers. Numeric text boxes rely on Visual Basic's implicit
' String-to-Integer conversion, with a Try/Catch that turns text it cannot convert into 0. A few
' properties wrap private fields instead of controls, and the PipeLength and Calculating_Area
' setters also refresh status labels. Circuits_Data builds its list from the register text boxes
' and the power results held in other fields, so those must be filled before it is read.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class WallHeatingForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These fields are Shared, so there is one copy for all instances of the form, starting from
    ''' these initial values (diameter "20", pipe distance 75, font size 125, cladding -1).
    ''' </summary>
    Private Shared m_SaveFamily As Integer = 0
    Private Shared m_SaveFunction_Heating As Boolean = False
    Private Shared m_SaveFunction_Cooling As Boolean = False
    Private Shared m_SaveDiameter As String = "20"
    Private Shared m_SaveCladding As Integer = -1
    Private Shared m_SaveThermalFactor As Double = 0
    Private Shared m_SaveThickness As Integer = 0
    Private Shared m_SavePipeDistance As Integer = 75
    Private Shared m_SaveHatching As Boolean = False
    Private Shared m_SaveFontSize As Integer = 125

    Public ReadOnly Property Register_Counter As Integer
        Get
            Return dryregistercounter
        End Get
    End Property

    Public Property Family As Integer
        Get
            ' The combo value is converted to an Integer by FormSupport.GetComboValueInt, and the
            ' setter selects by that same integer.
            Return FormSupport.GetComboValueInt(Me.ComboBox_Family)
        End Get
        Set(ByVal value As Integer)
            FormSupport.SetComboValue(Me.ComboBox_Family, value)
        End Set
    End Property

    Public Property Function_Heating As Boolean
        Get
            Return Me.CheckBox_Heating.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.CheckBox_Heating.Checked = value
        End Set
    End Property

    Public Property Function_Cooling As Boolean
        Get
            Return Me.CheckBox_Cooling.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.CheckBox_Cooling.Checked = value
        End Set
    End Property

    Public Property Diameter As String
        Get
            Return FormSupport.GetComboValue(Me.ComboBox_Diameter)
        End Get
        Set(ByVal value As String)
            FormSupport.SetComboValue(Me.ComboBox_Diameter, value)
        End Set
    End Property

    Public Property Cladding As Integer
        Get
            Return FormSupport.GetComboValueInt(Me.ComboBox_Cladding)
        End Get
        Set(ByVal value As Integer)
            FormSupport.SetComboValue(Me.ComboBox_Cladding, value)
        End Set
    End Property

    Public Property ThermalFactor As Double
        Get
            Try
                Return FormSupport.ToDouble(Me.TextBox_Lambda.Text)
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Double)
            Me.TextBox_Lambda.Text = value.ToString()
        End Set
    End Property

    Public Property Thickness As Integer
        Get
            Try
                ' The String-to-Integer conversion here is implicit. "12.6" becomes 13, while ""
                ' or "abc" throws InvalidCastException, which is caught and returned as 0. The
                ' temperature, font size and Circuits getters follow the same pattern.
                Return Me.TextBox_Thickness.Text
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            Me.TextBox_Thickness.Text = value.ToString()
        End Set
    End Property

    Public Property HeatingSupplyTemp As Integer
        Get
            Try
                Return Me.TextBox_Heating_Supply.Text
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            Me.TextBox_Heating_Supply.Text = value.ToString()
        End Set
    End Property

    Public Property HeatingReturnTemp As Integer
        Get
            Try
                Return Me.TextBox_Heating_Return.Text
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            Me.TextBox_Heating_Return.Text = value.ToString()
        End Set
    End Property

    Public Property CoolingSupplyTemp As Integer
        Get
            Try
                Return Me.TextBox_Cooling_Supply.Text
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            Me.TextBox_Cooling_Supply.Text = value.ToString()
        End Set
    End Property

    Public Property CoolingReturnTemp As Integer
        Get
            Try
                Return Me.TextBox_Cooling_Return.Text
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            Me.TextBox_Cooling_Return.Text = value.ToString()
        End Set
    End Property

    Public Property Hatching As Boolean
        Get
            Return Me.CheckBox_Hatching.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.CheckBox_Hatching.Checked = value
        End Set
    End Property

    Public Property FontSize As Integer
        Get
            Try
                Return Me.TextBox_FontSize.Text
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            Me.TextBox_FontSize.Text = value.ToString()
        End Set
    End Property

    Public Property WetDry As Integer
        Get
            ' No control backs this value. The PipeLength setter reads m_WetDry to choose the
            ' label colour.
            Return m_WetDry
        End Get
        Set(ByVal value As Integer)
            m_WetDry = value
        End Set
    End Property

    Public Property Type As Integer
        Get
            Return m_Type
        End Get
        Set(ByVal value As Integer)
            m_Type = value
        End Set
    End Property

    Public Property Circuits As Integer
        Get
            Try
                ' Circuits_Data reads this count to decide how many circuits to emit, so an
                ' unreadable box yields 0 here and only the first circuit is emitted.
                Return Me.TextBox_Circ.Text
            Catch
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            Me.TextBox_Circ.Text = value.ToString()
        End Set
    End Property

    Public Property Circuits_Data As List(Of Circuit)
        Get
            ' A new list is built on every read. The first circuit is always included, taken from
            ' ComboBox_Register, ComboBox_PipeDist, row 1 of wetregistertextboxes and power slots
            ' 0 and 3.
            Dim circuits_data_retlist As New List(Of Circuit)
            Dim newcirct As New Circuit
            newcirct.PipeLength = New List(Of Integer)

            'Collecting Data of First Circuit:
            newcirct.Register = FormSupport.GetComboValueInt(Me.ComboBox_Register)
            newcirct.PipeDist = FormSupport.GetComboValueInt(Me.ComboBox_PipeDist)
            ' The loop runs from 1 to the register count, so a count of 0 leaves PipeLength empty.
            ' Each text is converted implicitly to Integer with no Try around it, so non-numeric
            ' text raises an exception out of the getter.
            For circ1 = 1 To newcirct.Register Step 1
                newcirct.PipeLength.Add(wetregistertextboxes(1)(circ1).Text)
            Next
            ' Heating results sit in powercalcs_of_wetcircles slots 0 to 2 and cooling results in
            ' slots 3 to 5, one of each per circuit column.
            newcirct.Power = powercalcs_of_wetcircles(0)
            newcirct.CoolingPower = powercalcs_of_wetcircles(3)

            circuits_data_retlist.Add(newcirct)

            'Collecting Data of Second Circuit:
            If Me.Circuits > 1 Then
                newcirct = New Circuit
                newcirct.PipeLength = New List(Of Integer)

                newcirct.Register = FormSupport.GetComboValueInt(Me.ComboBox_Register2)
                newcirct.PipeDist = FormSupport.GetComboValueInt(Me.ComboBox_PipeDist2)
                For circ2 = 1 To newcirct.Register Step 1
                    newcirct.PipeLength.Add(wetregistertextboxes(2)(circ2).Text)
                Next
                newcirct.Power = powercalcs_of_wetcircles(1)
                newcirct.CoolingPower = powercalcs_of_wetcircles(4)

                circuits_data_retlist.Add(newcirct)
            End If

            'Collecting Data of Other Circuits:
            If Me.Circuits > 2 Then
                ' Every circuit from the third onward reads the same third-column controls, row 3
                ' of the text boxes and slots 2 and 5. With Circuits = 5 the list therefore has
                ' five entries, and the last three carry identical data.
                For circ_x = 3 To Circuits Step 1
                    newcirct = New Circuit
                    newcirct.PipeLength = New List(Of Integer)

                    newcirct.Register = FormSupport.GetComboValueInt(Me.ComboBox_Register3)
                    newcirct.PipeDist = FormSupport.GetComboValueInt(Me.ComboBox_PipeDist3)
                    For circ3 = 1 To newcirct.Register Step 1
                        newcirct.PipeLength.Add(wetregistertextboxes(3)(circ3).Text)
                    Next
                    newcirct.Power = powercalcs_of_wetcircles(2)
                    newcirct.CoolingPower = powercalcs_of_wetcircles(5)

                    circuits_data_retlist.Add(newcirct)
                Next
            End If

            Return circuits_data_retlist
        End Get
        Set(ByVal value As List(Of Circuit))

        End Set
    End Property

    Public Property PipeLength As Double
        Get
            Try
                ' The getter returns the value last stored by the setter, not a value read from a
                ' control.
                Return actualpipelength

            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Double)
            ' The setter stores the length and rebuilds the label. Given value 98.76 and
            ' oldpipelength 105.34, the label reads "Csőhossz: 98.8 (105.3) m". If oldpipelength
            ' is 1 or less, the parenthesised part is dropped and the label reads "Csőhossz: 98.8
            ' m".
            actualpipelength = value
            Dim oldpipelength_string As String = ""

            If oldpipelength > 1 Then
                oldpipelength_string &= " ("
                oldpipelength_string &= Math.Round(oldpipelength, 1).ToString()
                oldpipelength_string &= ")"
            End If
            oldpipelength_string &= " m"
            Me.Label_PipeLength.Text = "Csőhossz: " & Math.Round(value, 1).ToString() & oldpipelength_string
            ' Red is used only when WetDry is 1 and the length is strictly over 120, so exactly
            ' 120 stays black.
            If m_WetDry = 1 AndAlso value > 120 Then
                Me.Label_PipeLength.ForeColor = Color.Red
            Else
                Me.Label_PipeLength.ForeColor = Color.Black
            End If
        End Set
    End Property

    Public Property PipeDistance As Integer
        Get
            Return FormSupport.GetComboValueInt(Me.ComboBox_PD0)
        End Get
        Set(ByVal value As Integer)
            FormSupport.SetComboValue(Me.ComboBox_PD0, value)
        End Set
    End Property

    Public Property Calculating_Area As Double
        Get
            Return calc_area
        End Get
        Set(value As Double)
            calc_area = value
            ' Both values are divided by 1,000,000 for display in m², so the fields hold mm². For
            ' example, area 15,000,000 and calc_area 12,340,000 show as "Terület: 15 (12.3) m²".
            Me.Label_Area.Text = "Terület: " & Math.Round(area / 1000000, 1) & " (" & Math.Round(calc_area / 1000000, 1) & ") m²"
        End Set
    End Property

    Private Property SelectedItemType() As String
        Get
            Return _selecteditemtype
        End Get
        Set(ByVal value As String)
            _selecteditemtype = value
            Try
                ' The label shows the number of entries in m_wallheatingfields followed by the
                ' type text. Any exception, for example when the list is Nothing, is swallowed, so
                ' the label keeps its old text while _selecteditemtype is still updated.
                Me.Label_SelectedItem.Text = m_wallheatingfields.Count.ToString & " " & value
            Catch ex As System.Exception
            End Try
        End Set
    End Property
End Class
