' Partial designer half of a Windows Forms dialog that declares its controls and its working
' state, and releases them on close. The controls are grouped by numeric suffix, with each circuit
' group holding a pipe-distance combo box, a register combo box and three text boxes.
' Integer-keyed dictionaries let the form reach labels, text boxes and group boxes by number
' rather than by field name. The constructor builds the controls through InitializeComponent.
' Dispose frees the component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WallHeatingForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses on these controls bind their events; the trailing digit ties
    ''' each control to its circuit group, here group 2.
    ''' </summary>
    Friend WithEvents Label_PD32 As System.Windows.Forms.Label
    Friend WithEvents TextBox_PD32 As System.Windows.Forms.TextBox
    Friend WithEvents Label_PD22 As System.Windows.Forms.Label
    Friend WithEvents TextBox_PD22 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label_PD12 As System.Windows.Forms.Label
    Friend WithEvents TextBox_PD12 As System.Windows.Forms.TextBox
    Friend WithEvents Label_PL2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Register2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Register2 As System.Windows.Forms.Label
    Friend WithEvents Label_PipeDist2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_PipeDist2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Holds the controls whose names end in 3, so showing or hiding this box acts on the whole
    ''' third circuit at once.
    ''' </summary>
    Friend WithEvents GroupBox_Circ3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label_PD33 As System.Windows.Forms.Label
    Friend WithEvents TextBox_PD33 As System.Windows.Forms.TextBox
    Friend WithEvents Label_PD23 As System.Windows.Forms.Label
    Friend WithEvents TextBox_PD23 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label_PD13 As System.Windows.Forms.Label
    Friend WithEvents TextBox_PD13 As System.Windows.Forms.TextBox
    Friend WithEvents Label_PL3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Register3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Register3 As System.Windows.Forms.Label
    Friend WithEvents Label_PipeDist3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_PipeDist3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_PD0 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_PD0 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label_Thickness As System.Windows.Forms.Label
    Friend WithEvents TextBox_Thickness As System.Windows.Forms.TextBox
    Friend WithEvents Label_temp As System.Windows.Forms.Label
    Friend WithEvents Label_temp2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label_DryRegister3 As System.Windows.Forms.Label
    Friend WithEvents Label_DryRegister2 As System.Windows.Forms.Label
    Friend WithEvents Label_DryRegister1 As System.Windows.Forms.Label
    Friend WithEvents Label_DryRegister55 As System.Windows.Forms.Label
    Friend WithEvents Label_DryNumber As System.Windows.Forms.Label
    Friend WithEvents TextBox_DryNumber As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_NeedLabel As System.Windows.Forms.CheckBox

#Region "Falváltozók"

    ''' <summary>
    ''' Starts as Nothing and is not created here, so any code that reads it before it is assigned
    ''' must test for Nothing first.
    ''' </summary>
    Private m_wallheatingfields As List(Of DryWetField) = Nothing
    ''' <summary>
    ''' The codes are fixed integers listed below; any value outside them matches none of the listed
    ''' meanings.
    ''' </summary>
    Private m_WetDry As Integer
    ' 1 = Száraz padló
    ' 2 = Nedves padló
    ' 3 = Egyéb (mennyezet, stb)

    Private m_Type As Integer
    ' 1 = padlófűtés: előtér, nappali, konyha, mosdó, fürdőszoba, barlang, gyerekszoba, szauna, szobák
    ' 2 = padlófűtés1: tetőtér (szobák)
    ' 3 = mennyezetfűtés: padlástér, nappali, konyha, mosdó, fürdőszoba, barlang, gyerekszoba, szauna, szobák
    ' 4 = hűtés: előtér, nappali, konyha, mosdó, fürdőszoba, barlang, gyerekszoba, szobák

    Private area As Double                              'Hiba feladatok elvégzéséhez
    Private roomtemp As Double                          'Hiba feladatok elvégzéséhez
    Private roomtemp_cooling As Double
    ''' <summary>
    ''' Starts at 0, so a comparison made before the first calculation treats the previous length as
    ''' zero.
    ''' </summary>
    Private oldpipelength As Double = 0                 'Hiba feladatok elvégzéséhez
    Private actualpipelength As Double                  'Hiba feladatok elvégzéséhez
    Private calc_area As Double                         'Helyiség hőigény számításnál használom
    ''' <summary>
    ''' Both flags start True so that the first calculation runs unconditionally; clearing them
    ''' skips that recomputation.
    ''' </summary>
    Private areacalcneed As Boolean = True              'Csővezeték hossznál szükséges felület számításához
    Private hpvaluecalcneed As Boolean = True
    ''' <summary>
    ''' Created with the form and keyed by integer; Dictionary.Add throws on a duplicate key, while
    ''' indexer assignment overwrites it.
    ''' </summary>
    Private powercalcs_of_wetcircles As New Dictionary(Of Integer, Double)

    Private _selecteditemtype As String
    Private roomlist As New List(Of Objects.Room)

    ''' <summary>
    ''' Shared fields belong to the class rather than to one form, so a temperature saved in one
    ''' instance is seen by every later WallHeatingForm in the same process.
    ''' </summary>
    Private Shared m_SaveHeatingSupplyTemp As Integer
    Private Shared m_SaveHeatingReturnTemp As Integer
    Private Shared m_SaveCoolingSupplyTemp As Integer
    Private Shared m_SaveCoolingReturnTemp As Integer

    Private dryregistercounter As Integer

    ''' <summary>
    ''' These maps are declared without New and stay Nothing until code assigns them. The nested
    ''' maps take two integer keys to reach a single control.
    ''' </summary>
    Private LabelControlList As Dictionary(Of Integer, Label)
    Private wetregistertextboxes As Dictionary(Of Integer, Dictionary(Of Integer, TextBox))
    Private wetregisterlabels As Dictionary(Of Integer, Dictionary(Of Integer, Label))
    Private wetgroupboxes As Dictionary(Of Integer, GroupBox)

    Private maxregcount As Integer
    ''' <summary>
    ''' Starts at 1 for every new instance, unlike the Shared temperature fields above.
    ''' </summary>
    Private formlevel As Integer = 1
#End Region

    ''' <summary>
    ''' VB runs field initializers such as roomlist before this body, so those collections exist
    ''' when InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose itself even if components.Dispose throws.
        Try
            ' disposing is False when the call comes from the finalizer, and managed components
            ' must not be touched then, so the container is only released on an explicit dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
