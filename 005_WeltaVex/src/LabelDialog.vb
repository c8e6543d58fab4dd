' Presents a set of checkboxes and a text-size box that choose which pipe properties are labelled,
' and hands the choices to the caller as a LabelDialogResult. The shared Save fields carry the
' ticks and the size text from one dialog instance to the next: Load copies them into the
' controls, and FormClosing copies the controls back only after the OK button accepted the input.
' Callers can hide or disable the hot-water, sewage and rain-drain groups before showing the form,
' then read getLabelDialogResult once it returns OK.
Option Compare Text

Public Class LabelDialog


    ''' <summary>
    ''' Shared, so these values outlive any single dialog and are seen by every instance; only
    ''' Diameter and PipeType start ticked.
    ''' </summary>
    Public Shared SavecbDiameter As Boolean = True
    Public Shared SavecbPipeType As Boolean = True
    Public Shared SavecbPipeLenght As Boolean = False
    Public Shared SavecbPressure As Boolean = False
    Public Shared SavecbSpeed As Boolean = False
    Public Shared SavecbUsedPressure As Boolean = False
    Public Shared SavecbIsoThickness As Boolean = False
    Public Shared SavecbIsoType As Boolean = False
    Public Shared SavecbRDName As Boolean = False
    Public Shared SavecbRDNumber As Boolean = False
    Public Shared SavecbAngle As Boolean = False
    Public Shared SavecbFill As Boolean = False
    ''' <summary>
    ''' Kept as raw text rather than a number, so whatever was typed at OK time is restored verbatim
    ''' on the next Load.
    ''' </summary>
    Public Shared SavemTBTextSize As String = "125"


    ''' <summary>
    ''' Reads the controls at call time, so it reflects the live form state. The RDRainflow and
    ''' RDRunoff boxes have no Save field, so they begin from their designer state on each new
    ''' dialog.
    ''' </summary>
    Public Function getLabelDialogResult() As LabelDialogResult
        Dim result As LabelDialogResult = New LabelDialogResult
        result.UsedPressure = cbUsedPressure.Checked
        result.Pressure = cbPressure.Checked
        result.Speed = cbSpeed.Checked
        result.PipeType = cbPipeType.Checked
        result.Diameter = cbDiameter.Checked
        result.IsoType = cbIsoType.Checked
        result.IsoThickness = cbIsoThickness.Checked
        result.Angle = cbAngle.Checked
        result.Fill = cbFill.Checked
        result.PipeLength = cbPipeLength.Checked
        result.RDName = cbRDName.Checked
        result.RDNumber = cbRDNumber.Checked
        result.RDRainflow = cbRDRainFlow.Checked
        result.RDRunoff = cbRDRunoff.Checked


        Dim textSize As Integer

        ' The return value of TryParse is ignored; unparsable text such as "abc" leaves textSize
        ' at 0, while " 125 " trims and parses to 125.
        Integer.TryParse(mTBTextSize.Text.Trim(), textSize)

        result.TextSize = textSize
        Return result
    End Function


    Public Sub New()

        ' A Windows Form-tervezőhöz szükséges hívás.
        InitializeComponent()

        ' Initialisera eventuella komponenter i InitializeComponent-anropet.

    End Sub
    ''' <summary>
    ''' Disabling a group keeps its checkboxes visible but uncheckable; their current Checked values
    ''' still flow into the result.
    ''' </summary>
    Public Sub disableHot()
        gbHot.Enabled = False
    End Sub
    Public Sub disableSewage()
        gbSewage.Enabled = False
    End Sub
    ''' <summary>
    ''' Restores the hot and sewage groups and hides the rain-drain group, reversing enableRD.
    ''' </summary>
    Public Sub disableRD()
        gbHot.Visible = True
        gbSewage.Visible = True
        gbRainDrain.Visible = False

    End Sub
    ''' <summary>
    ''' SendToBack moves gbHot to the bottom of the z-order among its sibling controls.
    ''' </summary>
    Public Sub enableRD()
        gbHot.Visible = False
        gbSewage.Visible = False
        gbHot.SendToBack()
        gbRainDrain.Visible = True
    End Sub


    ''' <summary>
    ''' Closes with OK only when the size box holds a non-zero number; otherwise the form stays open
    ''' and nothing is saved.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click


        ' OrElse stops before Parse when the box is empty. "0" shows the error message, while
        ' "125" passes and closes the form.
        If (mTBTextSize.Text.Equals(String.Empty) OrElse Integer.Parse(mTBTextSize.Text.Trim()) = 0) Then
            MessageBox.Show("Kérem, betűméretnek 0-nál nagyobb számot adjon meg!", "Figyelem!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Sets the captions in code on every load, then fills the checkboxes from the shared fields,
    ''' so the last accepted choices reappear.
    ''' </summary>
    Private Sub LabelDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = "Címkézés"
        btnCancel.Text = "Mégsem"
        cbDiameter.Text = "Cső átmérője"
        cbPipeType.Text = "Cső típusa"
        cbSpeed.Text = "Áramlási sebesség"
        cbPressure.Text = "Nyomásveszteség"
        cbUsedPressure.Text = "Elhasznált nyomás"
        cbIsoType.Text = "Csőszigetelés típusa"
        cbIsoThickness.Text = "Csőszigetelés vastagsága"
        cbAngle.Text = "Lejtés mértéke"
        cbFill.Text = "Telítettségi fok"


        gbDefault.Text = "Általános paraméterek"
        gbHot.Text = "Melegvíz paraméterek"
        gbSewage.Text = "Szennyvíz paraméterek"

        groupBox1.Text = "Egyéb paraméterek"
        label1.Text = "Feliratok betűmérete:"
        cbPipeLength.Text = "Csőhossz"

        gbRainDrain.Text = "Tetőösszefolyó paraméterek"
        cbRDRunoff.Text = "Tető lefolyási tényező"
        ' Each value comes from the previous OK close, or from the field initialisers if the
        ' dialog has never been accepted.
        cbDiameter.Checked = SavecbDiameter
        cbPipeType.Checked = SavecbPipeType
        cbPipeLength.Checked = SavecbPipeLenght
        cbPressure.Checked = SavecbPressure
        cbIsoThickness.Checked = SavecbIsoThickness
        cbIsoType.Checked = SavecbIsoType
        cbRDName.Checked = SavecbRDName
        cbRDNumber.Checked = SavecbRDNumber
        cbAngle.Checked = SavecbAngle
        cbFill.Checked = SavecbFill
        cbUsedPressure.Checked = SavecbUsedPressure
        cbSpeed.Checked = SavecbSpeed
        mTBTextSize.Text = SavemTBTextSize
    End Sub

    ''' <summary>
    ''' Runs on every kind of close, including Cancel and the window's close button.
    ''' </summary>
    Private Sub LabelDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close persists the choices; any other close leaves the shared fields
        ' unchanged.
        If DialogResult <> DialogResult.OK Then
            Exit Sub
        End If
        SavecbDiameter = cbDiameter.Checked
        SavecbPipeType = cbPipeType.Checked
        SavecbPipeLenght = cbPipeLength.Checked
        SavecbPressure = cbPressure.Checked
        SavecbIsoThickness = cbIsoThickness.Checked
        SavecbIsoType = cbIsoType.Checked
        SavecbRDName = cbRDName.Checked
        SavecbRDNumber = cbRDNumber.Checked
        SavecbAngle = cbAngle.Checked
        SavecbFill = cbFill.Checked
        SavecbUsedPressure = cbUsedPressure.Checked
        SavecbSpeed = cbSpeed.Checked
        ' Copied after btnOk has validated it, so the stored text is non-empty and not zero.
        SavemTBTextSize = mTBTextSize.Text
    End Sub
End Class

''' <summary>
''' Plain value holder filled by getLabelDialogResult; each flag says whether that property should
''' be labelled.
''' </summary>
Public Class LabelDialogResult

#Region "Privát változók"
    Private m_usedPressure As Boolean
    Private m_pressure As Boolean
    Private m_speed As Boolean
    Private m_pipeType As Boolean
    Private m_diameter As Boolean
    Private m_isoType As Boolean
    Private m_isoThickness As Boolean
    Private m_angle As Boolean
    Private m_fill As Boolean
    ''' <summary>
    ''' Zero when the size text could not be parsed, since getLabelDialogResult stores TryParse's
    ''' output as is.
    ''' </summary>
    Private m_textSize As Integer
    Private m_pipelength As Boolean

    Private m_RDName As Boolean
    Private m_RDNumber As Boolean
    Private m_RDRainflow As Boolean
    Private m_RDRunoff As Boolean
#End Region

    Public Sub New()
    End Sub

    Public Property RDName As Boolean
        Get
            Return m_RDName
        End Get
        Set(value As Boolean)
            m_RDName = value
        End Set
    End Property

    Public Property RDNumber As Boolean
        Get
            Return m_RDNumber
        End Get
        Set(value As Boolean)
            m_RDNumber = value
        End Set
    End Property

    Public Property RDRainflow As Boolean
        Get
            Return m_RDRainflow
        End Get
        Set(value As Boolean)
            m_RDRainflow = value
        End Set
    End Property

    Public Property RDRunoff As Boolean
        Get
            Return m_RDRunoff
        End Get
        Set(value As Boolean)
            m_RDRunoff = value
        End Set
    End Property

    Public Property PipeLength() As Boolean
        Get
            Return m_pipelength
        End Get
        Set(ByVal value As Boolean)
            m_pipelength = value
        End Set
    End Property


    Public Property UsedPressure() As Boolean
        Get
            Return m_usedPressure
        End Get
        Set(ByVal value As Boolean)
            m_usedPressure = value
        End Set
    End Property

    Public Property Pressure() As Boolean
        Get
            Return m_pressure
        End Get
        Set(ByVal value As Boolean)
            m_pressure = value
        End Set
    End Property

    Public Property Speed() As Boolean
        Get
            Return m_speed
        End Get
        Set(ByVal value As Boolean)
            m_speed = value
        End Set
    End Property

    Public Property PipeType() As Boolean
        Get
            Return m_pipeType
        End Get
        Set(ByVal value As Boolean)
            m_pipeType = value
        End Set
    End Property

    Public Property Diameter() As Boolean
        Get
            Return m_diameter
        End Get
        Set(ByVal value As Boolean)
            m_diameter = value
        End Set
    End Property

    Public Property IsoType() As Boolean
        Get
            Return m_isoType
        End Get
        Set(ByVal value As Boolean)
            m_isoType = value
        End Set
    End Property

    Public Property IsoThickness() As Boolean
        Get
            Return m_isoThickness
        End Get
        Set(ByVal value As Boolean)
            m_isoThickness = value
        End Set
    End Property

    Public Property Angle() As Boolean
        Get
            Return m_angle
        End Get
        Set(ByVal value As Boolean)
            m_angle = value
        End Set
    End Property

    Public Property Fill() As Boolean
        Get
            Return m_fill
        End Get
        Set(ByVal value As Boolean)
            m_fill = value
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter hold no range check; a caller can set 0 or a negative value.
    ''' </summary>
    Public Property TextSize() As Integer
        Get
            Return m_textSize
        End Get
        Set(ByVal value As Integer)
            m_textSize = value
        End Set
    End Property

End Class
