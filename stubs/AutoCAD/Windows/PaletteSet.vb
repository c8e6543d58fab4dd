' Stand-in for the host's palette windows (Windows.Window, PaletteSet, Palette): a palette set is
' a modeless form holding the plug-in's user controls.

Namespace Windows

    <Flags>
    Public Enum PaletteSetStyles
        NameEditable = 1
        ShowPropertiesMenu = 2
        ShowAutoHideButton = 4
        ShowCloseButton = 8
        UsePaletteNameAsTitleForSingle = &H1000
    End Enum

    Public Class Window
        Inherits Runtime.DisposableWrapper

        Friend ReadOnly Form As New Global.System.Windows.Forms.Form()

        Friend Sub New()
        End Sub

        Public Property Visible As Boolean
            Get
                Return Form.Visible
            End Get
            Set(value As Boolean)
                Form.Visible = value
            End Set
        End Property
    End Class

    Public Class Palette
        Public ReadOnly Property Name As String

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class PaletteSet
        Inherits Window

        Private ReadOnly m_Name As String
        Private ReadOnly m_Palettes As New List(Of Palette)
        Private m_Style As PaletteSetStyles

        ''' <summary>
        ''' The toolID is ignored here; the host uses it to keep the palette set's size, position
        ''' and docking between sessions.
        ''' </summary>
        Public Sub New(name As String, toolID As Guid)
            m_Name = name
            Form.Text = name
            Form.ShowInTaskbar = False
            Form.FormBorderStyle = Global.System.Windows.Forms.FormBorderStyle.SizableToolWindow
            ' Closing a palette set hides it; it stays for the next Visible = True.
            AddHandler Form.FormClosing, Sub(sender As Object, e As Global.System.Windows.Forms.FormClosingEventArgs)
                                             If e.CloseReason = Global.System.Windows.Forms.CloseReason.UserClosing Then
                                                 e.Cancel = True
                                                 Form.Hide()
                                             End If
                                         End Sub
        End Sub

        Public Property Style As PaletteSetStyles
            Get
                Return m_Style
            End Get
            Set(value As PaletteSetStyles)
                m_Style = value
                Form.ControlBox = (value And PaletteSetStyles.ShowCloseButton) <> 0
                SetTitle()
            End Set
        End Property

        Public Property MinimumSize As Global.System.Drawing.Size
            Get
                Return Form.MinimumSize
            End Get
            Set(value As Global.System.Drawing.Size)
                Form.MinimumSize = value
            End Set
        End Property

        ''' <summary>Whether the palette keeps the focus when the mouse leaves it (no effect here).</summary>
        Public Property KeepFocus As Boolean

        ''' <summary>Adds a palette showing the control; it fills the window.</summary>
        Public Function Add(name As String, control As Global.System.Windows.Forms.Control) As Palette
            Dim p As New Palette(name)
            m_Palettes.Add(p)
            ' The host shows several palettes in one set as tabs, but here each control fills the
            ' same form, so a second palette overlaps the first.
            control.Dock = Global.System.Windows.Forms.DockStyle.Fill
            Form.Controls.Add(control)
            SetTitle()
            Return p
        End Function

        Private Sub SetTitle()
            Form.Text = If((m_Style And PaletteSetStyles.UsePaletteNameAsTitleForSingle) <> 0 AndAlso m_Palettes.Count = 1, m_Palettes(0).Name, m_Name)
        End Sub
    End Class

End Namespace
