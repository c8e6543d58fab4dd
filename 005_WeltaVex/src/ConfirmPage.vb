' Builds a read-only summary of the values gathered on the client, site, discipline and floors
' pages each time the wizard enters this page. The summary has two parts: a tree preview of the
' project structure and a label/value grid of the entered data. The four source pages are read
' through properties that are not assigned in this file. Read and Write are empty, so this page
' adds nothing to the project and takes nothing from it.
Imports System.Windows.Forms
Public Class ConfirmPage
    Inherits WizardPage

    Public Property ClientData As ClientDataPage
    Public Property SiteData As SiteDataPage
    Public Property DisciplineData As DisciplineDataPage
    Public Property Floors As FloorsPage

    Friend Overrides Sub OnPageEnter()
        MyBase.OnPageEnter()
        'Define Tree
        PreviewTreeView.Nodes.Clear()
        ' Both controls are cleared on every entry, so going back and returning rebuilds the
        ' preview instead of appending a second copy.
        ProjectDataGridView.Rows.Clear()
        Dim Child As TreeNode
        Dim Parent As TreeNode
        ' If any of these three pages is missing, the tree and grid stay empty. Floors is not
        ' checked here, so it must be set whenever the other three are.
        If Me.ClientData IsNot Nothing And Me.SiteData IsNot Nothing And Me.DisciplineData IsNot Nothing Then
            Parent = New TreeNode(ClientData.ProjectName)
            'Client data
            PreviewTreeView.Nodes.Add(Parent)
            'Site data
            Child = New TreeNode("Szintek")
            Parent.Nodes.Add(Child)
            ' Moving Parent to the "Szintek" node nests each floor under it, in the order the
            ' floors page lists them.
            Parent = Child
            Dim Floor As WeltaVex.ProjectMan.Project.Floor
            For Each Floor In Me.Floors.Floors
                Child = New TreeNode(Floor.Name)
                Parent.Nodes.Add(Child)
            Next
            'Discipline data
            Child = New TreeNode("Dokumentáció")
            ' Parent.Parent leads back to the project root, so the documentation node becomes a
            ' sibling of "Szintek" rather than a floor.
            Parent.Parent.Nodes.Add(Child)
            PreviewTreeView.ExpandAll()
            ' Rows are appended in call order, so the order below is the order shown in the grid.
            With Me.ProjectDataGridView.Rows
                Me.ProjectDataGridView.Rows.Add("Projekt neve:", Me.ClientData.ProjectName)
                .Add("Név:", Me.ClientData.ClientName)
                ' The stored country is passed through the "countries" domain lookup to get the
                ' displayed text.
                .Add("   Ország:", FormSupport.GetValueOfDomain("countries", Me.ClientData.Country, "", ""))
                .Add("   Város:", Me.ClientData.City)
                .Add("   Ir.szám:", Me.ClientData.Zip)
                .Add("   Cím:", Me.ClientData.Address)
                .Add("Ingatlan:", Me.SiteData.PropertyID)
                .Add("   Ország:", FormSupport.GetValueOfDomain("countries", Me.SiteData.Country, "", ""))
                .Add("   Város:", Me.SiteData.City)
                .Add("   Ir.szám:", Me.SiteData.Zip)
                .Add("   Cím:", Me.SiteData.Address)
                .Add("Hosszúság:", Me.SiteData.Longitude)
                .Add("Szélesség:", Me.SiteData.Latitude)
                .Add("Tájolás északhoz képest:", Me.SiteData.NorthAngle)
                .Add("Magasság:", Me.SiteData.Elevation)
                .Add("Viszonyítás:", Me.SiteData.Above)
                .Add("Épület típusa:", FormSupport.GetValueOfDomain("buildingtype", Me.DisciplineData.BuildingType, "", ""))
                .Add("Napi vízfogyasztás (l/fő):", Me.DisciplineData.WaterConsumption)
                .Add("Födém vastagsága:", Me.DisciplineData.Slab_thickness)
                .Add("Belmagasság:", Me.DisciplineData.Ceiling_height)
                ' A row with an empty value acts as a section heading for the rows that follow it.
                .Add("Víz:", "")
                .Add("Külső téli méretezési hőm.:", Me.DisciplineData.WinterTemperature)
                .Add("HMV hőmérséklet:", Me.DisciplineData.HWTemperature)
                .Add("Méretezési sebesség: ", Me.DisciplineData.WaterCalcVelocity)
                .Add("Strang sebesség:", Me.DisciplineData.WaterStrangVelocity)
                .Add("Fűtés:", "")
                .Add("Méretezési sebesség: ", Me.DisciplineData.HeatingCalcVelocity)
                .Add("Strang sebesség:", Me.DisciplineData.HeatingStrangVelocity)
                .Add("Előremenő víz hőmérséklete: ", Me.DisciplineData.HC_Forw)
                .Add("Visszatérő víz hőmérséklete: ", Me.DisciplineData.HC_Bacw)
                ' Fixed stays empty when HeatingFixed is Nothing. A value of 2 shows "Visszatérő",
                ' and any other value, such as 1, shows "Előremenő".
                Dim Fixed As String = ""
                If Me.DisciplineData.HeatingFixed IsNot Nothing Then
                    If CInt(Me.DisciplineData.HeatingFixed) = 2 Then
                        Fixed = "Visszatérő"
                    Else
                        Fixed = "Előremenő"
                    End If
                End If
                .Add("Kötött irány: ", Fixed)
                .Add("Padlófűtés:", "")
                .Add("Előremenő víz hőmérséklete:", Me.DisciplineData.FH_Forw)
                .Add("Visszatérő víz hőmérséklete:", Me.DisciplineData.FH_Bacw)
                .Add("Hűtés:", "")
                .Add("Előremenő víz hőmérséklete:", Me.DisciplineData.CC_Forw)
                .Add("Visszatérő víz hőmérséklete:", Me.DisciplineData.CC_Bacw)
                .Add("Hűtőközeg: ", Me.DisciplineData.FluidType)
                ' An empty object array adds a blank row that separates the description from the
                ' data above it.
                ProjectDataGridView.Rows.Add(New Object() {})
                .Add("Leírás:", Me.ClientData.Description)
            End With

        End If
    End Sub


    ''' <summary>
    ''' The captions are set once on load. OnPageEnter refills the contents on every visit.
    ''' </summary>
    Private Sub ConfirmPage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Caption = "Adatok ellenőrzése"
        Me.PreviewGroupBox.Text = "Előnézet"
        Me.ProjectGroupBox.Text = "Projekt adatok"
    End Sub

    Private Sub ProjectGroupBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProjectGroupBox.Enter

    End Sub

    Friend Overrides Sub Read(ByVal proj As ProjectMan.Project)

    End Sub

    Friend Overrides Sub Write(ByVal proj As ProjectMan.Project)

    End Sub

End Class
