Namespace Licencing

    ''' <summary>
    ''' The settings of one licensed application, as LicenceFile reads them. Filled by
    ''' LicenceFactory's builder.
    ''' </summary>
    Public Class Licenceable
        ''' <summary>
        ''' These properties are Friend, so only this assembly and those granted InternalsVisibleTo
        ''' read them; other code sets them only through LicenceFactory.Builder.
        ''' </summary>
        Friend Property Application As String
        Friend Property Version As String
        Friend Property Level As IdentificationLevel
        Friend Property Password As String
        ''' <summary>
        ''' Starts as Direct, and the Builder methods below leave it alone.
        ''' </summary>
        Friend Property ServerType As ServerTypes = ServerTypes.Direct
        Friend Property DemoDays As Integer
        ''' <summary>
        ''' Starts at -1, and only Builder.Runs overwrites it, so a licence built without calling
        ''' Runs keeps -1.
        ''' </summary>
        Friend Property RunLimit As Long = -1
        Friend Property CanChangeServerAddress As Boolean
        Friend Property RegisterServerAddress As String
        Friend Property RegisterEmail As String
        Friend Property RegisterFax As String
        Friend Property RegisterMail As String
        Friend Property PublicKey As String
        ''' <summary>
        ''' Like RegisterEmail, RegisterFax and RegisterMail, no Builder method below sets this, so
        ''' a built licence keeps its default of False.
        ''' </summary>
        Friend Property Intermediate As Boolean
    End Class

    ''' <summary>
    ''' A licence: Check throws when it is not valid, ShowForm shows the registration dialog.
    ''' </summary>
    Public Class Licence
        Inherits Licenceable

        ''' <summary>
        ''' Indexes LicenceFile.Current with this licence to get its entry, then passes that entry
        ''' to the same Current object's Check.
        ''' </summary>
        Public Sub Check()
            LicenceFile.Current.Check(LicenceFile.Current(Me))
        End Sub

        ''' <summary>
        ''' Setup receives this licence and its entry from LicenceFile.Current before ShowDialog
        ''' blocks until the dialog closes.
        ''' </summary>
        Public Sub ShowForm()
            Dim f As New LicenceForm
            f.Setup(Me, LicenceFile.Current(Me))
            f.ShowDialog()
        End Sub
    End Class

    Public NotInheritable Class LicenceFactory

        ''' <summary>
        ''' Each call starts a fresh Builder wrapping a fresh Licence, so separate chains never
        ''' share settings.
        ''' </summary>
        Public Shared Function Create() As Builder
            Return New Builder
        End Function

        Public NotInheritable Class Builder
            ''' <summary>
            ''' The single Licence that every setter writes into and that Build hands out.
            ''' </summary>
            Private ReadOnly lic As New Licence

            ''' <summary>
            ''' Each setter stores its value on lic and returns this same builder so calls chain;
            ''' calling a setter again overwrites the earlier value.
            ''' </summary>
            Public Function Application(value As String) As Builder
                lic.Application = value
                Return Me
            End Function

            Public Function Version(value As String) As Builder
                lic.Version = value
                Return Me
            End Function

            Public Function Level(value As IdentificationLevel) As Builder
                lic.Level = value
                Return Me
            End Function

            Public Function DemoDays(value As Integer) As Builder
                lic.DemoDays = value
                Return Me
            End Function

            Public Function Runs(value As Long) As Builder
                lic.RunLimit = value
                Return Me
            End Function

            Public Function CanChangeServerAddress(value As Boolean) As Builder
                lic.CanChangeServerAddress = value
                Return Me
            End Function

            Public Function RegisterServerAddress(value As String) As Builder
                lic.RegisterServerAddress = value
                Return Me
            End Function

            Public Function PublicKey(value As String) As Builder
                lic.PublicKey = value
                Return Me
            End Function

            Public Function Password(value As String) As Builder
                lic.Password = value
                Return Me
            End Function

            ''' <summary>
            ''' Returns lic itself, not a copy, so a second Build gives the same object and setters
            ''' called after Build still change the licence already handed out.
            ''' </summary>
            Public Function Build() As Licence
                Return lic
            End Function
        End Class
    End Class

End Namespace
