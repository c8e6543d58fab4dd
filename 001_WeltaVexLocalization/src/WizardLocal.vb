''' <summary>
''' Several labels appear in both SiteDataPageLocal and DisciplineDataPageLocal: BTypeLabel,
''' NorthAngleLabel, AboveLabel, SepLabel, ElevationLabel, WinterLabel, HWLabel and Baltic. Each is
''' its own constant, so a wording change has to be repeated in every class that holds it.
''' </summary>
Public Class WizardLocal

    Class WizardFormLocal
        Public Const FinishButtonText As String = "Finish"
        Public Const DataIsMissing As String = "Data is missing!"
        ''' <summary>
        ''' The Previous and Next buttons show arrow glyphs and no words, so these texts read the
        ''' same in any language but must still fit the button width.
        ''' </summary>
        Public Const PrevButtonText As String = "<<<"
        Public Const NextButtonText As String = ">>>"
    End Class

    Class ClientDataPageLocal
        ''' <summary>
        ''' Each page class keeps its own Caption, so the same member name yields a different title
        ''' depending on the enclosing class.
        ''' </summary>
        Public Const Caption As String = "Project name and client datas"
        'Select folder text
        Public Const SelectFolder As String = "Select folder"
        'Project name
        Public Const lbProjectName As String = "Project name:"
        'Path of project folder
        Public Const PathLabel As String = "Project path:"
        'Project description (for additional infos)
        Public Const DescriptionLabel As String = "Description:"
        'GroupBox of client data
        Public Const gbClientData As String = "Client data"
        'Address
        Public Const lbAddress As String = "Address:"
        'Zip code
        Public Const lbZip As String = "Zip:"
        'City
        Public Const lbCity As String = "City:"
        'Country
        Public Const lbCountry As String = "Country:"
        'Name
        Public Const lbName As String = "Name:"
    End Class

    Class SiteDataPageLocal
        Public Const Caption As String = "Project site data"
        'Property ID
        Public Const PropertyIDLabel As String = "Property ID:"
        'Geographical longitude
        Public Const LongitudeLabel As String = "Longitude:"
        'Geographical latitude
        Public Const LatitudeLabel As String = "Latitude:"
        'Water consumption for one person per day
        Public Const WaterConsLabel As String = "Water consumption/day (l/pe)"
        'Type of building
        Public Const BTypeLabel As String = "Building type:"
        'Angle between north and the positive X axis
        Public Const NorthAngleLabel As String = "Siting according to North:"
        'Text to right of the drawing area
        Public Const AboveLabel As String = "Above:"
        'List separator character
        Public Const SepLabel As String = "List separator character:"
        'Elevation
        Public Const ElevationLabel As String = "Elevation:"
        'Outdoor minimum temperature
        Public Const WinterLabel As String = "Outdoor desing temperature:"
        'Hot water temperature
        Public Const HWLabel As String = "Hot water temperature:"

        'Address
        Public Const lbAddress As String = "Address:"
        'Zip code
        Public Const lbZip As String = "Zip:"
        'City
        Public Const lbCity As String = "City:"
        'Country
        Public Const lbCountry As String = "Country:"
        Public Const Baltic As String = "Baltic sea"

    End Class

    Class FloorsPageLocal
        Public Const Caption As String = "Floor data"

        Public Const btnNewFloor As String = "New floor"
        Public Const btnDelFloor As String = "Delete floor"

        Public Const colName As String = "Name"
        Public Const colHeight As String = "Height (mm)"

        ''' <summary>
        ''' This message covers every column of the floor grid, Name as well as Height (mm), so one
        ''' text serves any empty cell.
        ''' </summary>
        Public Const FloorError As String = "All the fields must be filled!"
    End Class

    Class ConfirmPageLocal
        ''' <summary>
        ''' The confirm page has only a caption and two labels. Field names shown in its preview
        ''' come from the other page classes.
        ''' </summary>
        Public Const Caption As String = "Confirm project"
        'Preview
        Public Const Preview As String = "Preview"
        'Project data Label (Info)
        Public Const ProjectDatas As String = "Project data"
    End Class

    Class DisciplineDataPageLocal
        Public Const Caption As String = "Discipline data"

        'Type of building
        Public Const BTypeLabel As String = "Building type:"
        'Angle between north and the positive X axis
        Public Const NorthAngleLabel As String = "Siting according to North:"
        'Text to right of the drawing area
        Public Const AboveLabel As String = "Above:"
        'List separator character
        Public Const SepLabel As String = "List separator character:"

        'Elevation
        Public Const ElevationLabel As String = "Elevation:"
        'Outdoor minimum temperature
        Public Const WinterLabel As String = "Outdoor desing temperature:"
        'Hot water temperature
        Public Const HWLabel As String = "Hot water temperature:"
        'Strang velocity
        Public Const StrangVelocityLabel As String = "Strang velocity:"

        'Test for board
        Public Const Baltic As String = "Baltic sea"

        'Board
        Public Const BLabel As String = "Building"
        'Water
        Public Const WLabel As String = "Water"
        'Heating
        Public Const HLabel As String = "Heating"
        'Floor heating
        Public Const FloorHeatingLabel As String = "Floor heating"

        'Fixed elements
        Public Const FixedLabel As String = "Fixed:"
    End Class
End Class
