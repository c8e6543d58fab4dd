' Holds compile-time text constants for the pages of a wizard, with one nested class per page plus
' one for the shared navigation buttons, so each page reads its captions and labels as
' WizardLocal.PageClass.Member. Option Compare Text would make string comparisons in this file
' case-insensitive, but none occur here. Const values are copied into calling code when it
' compiles, so edited text shows up in another assembly only after that assembly is rebuilt.
Option Compare Text

Imports System.Resources

Public Class WizardLocal


    ''' <summary>
    ''' The previous and next texts are plain arrow symbols rather than words, so editing the other
    ''' entries of this class does not affect them.
    ''' </summary>
    Public Class WizardFormLocal
        Public Const FinishButtonText As String = "Befejez"
        Public Const DataIsMissing As String = "Hiányzó adat!"
        Public Const PrevButtonText As String = "<<<"
        Public Const NextButtonText As String = ">>>"
    End Class

    Public Class ClientDataPageLocal
        ''' <summary>
        ''' Each page class defines a Caption member, so a caller can read the page title by the
        ''' same member name on any of them. Because each class is its own scope, the same member
        ''' name can carry a different value on each page.
        ''' </summary>
        Public Const Caption As String = "Projektnév és ügyfél adatok"
        Public Const SelectFolder As String = "Válasszon könyvtárat"
        Public Const lbProjectName As String = "Projekt neve:"
        Public Const PathLabel As String = "Projekt útvonal:"
        Public Const DescriptionLabel As String = "Leírás:"
        Public Const gbClientData As String = "Ügyfél adat"
        ''' <summary>
        ''' lbAddress, lbZip, lbCity and lbCountry also appear in SiteDataPageLocal with identical
        ''' text. They are separate constants, so changing the label on one page leaves the other
        ''' page untouched.
        ''' </summary>
        Public Const lbAddress As String = "Cím:"
        Public Const lbZip As String = "Ir.szám:"
        Public Const lbCity As String = "Város:"
        Public Const lbCountry As String = "Ország:"
        Public Const lbName As String = "Név:"

    End Class

    Public Class SiteDataPageLocal
        Public Const Caption As String = "Projekt adatok"
        Public Const PropertyIDLabel As String = "Ingatlan:"
        Public Const LongitudeLabel As String = "Hosszúság:"
        Public Const LatitudeLabel As String = "Szélesség:"
        Public Const WaterConsLabel As String = "Napi vízfogyasztás (l/fő)"
        Public Const BTypeLabel As String = "Épület típusa:"
        Public Const NorthAngleLabel As String = "Tájolás északhoz képest:"
        Public Const AboveLabel As String = "Viszonyítás:"
        Public Const SepLabel As String = "Lista elválasztó karakter:"
        Public Const ElevationLabel As String = "Magasság:"
        Public Const WinterLabel As String = "Külső téli méretezési hőm.:"
        Public Const HWLabel As String = "HMV hőmérséklet:"
        Public Const lbAddress As String = "Cím:"
        Public Const lbZip As String = "Ir.szám:"
        Public Const lbCity As String = "Város:"
        Public Const lbCountry As String = "Ország:"
        ''' <summary>
        ''' Baltic also exists in DisciplineDataPageLocal; both copies have to be edited to keep the
        ''' two pages consistent.
        ''' </summary>
        Public Const Baltic As String = "Balti tenger"

    End Class

    Public Class FloorsPageLocal
        Public Const Caption As String = "Emeletek adatai"
        Public Const btnNewFloor As String = "Új szint"
        Public Const btnDelFloor As String = "Szint törlés"
        Public Const colName As String = "Név"
        Public Const colHeight As String = "Magasság (mm)"
        ''' <summary>
        ''' FloorError is message text only; the check that every field is filled belongs to the
        ''' code that displays it.
        ''' </summary>
        Public Const FloorError As String = "Minden mezőt ki kell tölteni!"

    End Class

    Public Class ConfirmPageLocal
        Public Const Caption As String = "Adatok ellenőrzése"
        Public Const Preview As String = "Előnézet"
        Public Const ProjectDatas As String = "Projekt adatok"

    End Class
    Public Class DisciplineDataPageLocal
        Public Const Caption As String = "Szakági adatok"
        ''' <summary>
        ''' BTypeLabel through HWLabel repeat the same-named members of SiteDataPageLocal with
        ''' identical text. Editing one class does not update the other, so a wording change has to
        ''' be made in both.
        ''' </summary>
        Public Const BTypeLabel As String = "Épület típusa:"
        Public Const NorthAngleLabel As String = "Tájolás északhoz képest:"
        Public Const AboveLabel As String = "Viszonyítás:"
        Public Const SepLabel As String = "Lista elválasztó karakter:"
        Public Const ElevationLabel As String = "Magasság:"
        Public Const WinterLabel As String = "Külső téli méretezési hőm.:"
        Public Const HWLabel As String = "HMV hőmérséklet:"
        ''' <summary>
        ''' StrangVelocityLabel, the single-letter B/W/H labels, FloorHeatingLabel and FixedLabel
        ''' exist only on this page and have no counterpart in SiteDataPageLocal.
        ''' </summary>
        Public Const StrangVelocityLabel As String = "Strang sebesség:"
        Public Const Baltic As String = "Balti tenger"
        Public Const BLabel As String = "Épület"
        Public Const WLabel As String = "Víz"
        Public Const HLabel As String = "Fűtés"
        Public Const FloorHeatingLabel As String = "Padlófűtés"
        Public Const FixedLabel As String = "Kötött:"

    End Class


End Class
