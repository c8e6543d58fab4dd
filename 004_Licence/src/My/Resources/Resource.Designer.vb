Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class Resource

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Licence.Resource", GetType(Resource).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property AlreadyExpired() As String
            Get
                Return ResourceManager.GetString("AlreadyExpired", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Applied() As String
            Get
                Return ResourceManager.GetString("Applied", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CanRun() As String
            Get
                Return ResourceManager.GetString("CanRun", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CantApply() As String
            Get
                Return ResourceManager.GetString("CantApply", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Demo() As String
            Get
                Return ResourceManager.GetString("Demo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DemoExpireAt() As String
            Get
                Return ResourceManager.GetString("DemoExpireAt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DemoExpired() As String
            Get
                Return ResourceManager.GetString("DemoExpired", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorInterNoValid() As String
            Get
                Return ResourceManager.GetString("ErrorInterNoValid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorInterOutOfLicence() As String
            Get
                Return ResourceManager.GetString("ErrorInterOutOfLicence", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorNoProv() As String
            Get
                Return ResourceManager.GetString("ErrorNoProv", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorProvUnknown() As String
            Get
                Return ResourceManager.GetString("ErrorProvUnknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorTime() As String
            Get
                Return ResourceManager.GetString("ErrorTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorUnknown() As String
            Get
                Return ResourceManager.GetString("ErrorUnknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Expired() As String
            Get
                Return ResourceManager.GetString("Expired", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExpiredAt() As String
            Get
                Return ResourceManager.GetString("ExpiredAt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Granted() As String
            Get
                Return ResourceManager.GetString("Granted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NeedProvision() As String
            Get
                Return ResourceManager.GetString("NeedProvision", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NextProv() As String
            Get
                Return ResourceManager.GetString("NextProv", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoServer() As String
            Get
                Return ResourceManager.GetString("NoServer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotGranted() As String
            Get
                Return ResourceManager.GetString("NotGranted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseCorrect() As String
            Get
                Return ResourceManager.GetString("PleaseCorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseFill() As String
            Get
                Return ResourceManager.GetString("PleaseFill", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Unknown() As String
            Get
                Return ResourceManager.GetString("Unknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Unlimited() As String
            Get
                Return ResourceManager.GetString("Unlimited", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WaitExpire() As String
            Get
                Return ResourceManager.GetString("WaitExpire", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WaitExpired() As String
            Get
                Return ResourceManager.GetString("WaitExpired", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WaitResponse() As String
            Get
                Return ResourceManager.GetString("WaitResponse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WaitResponseExpired() As String
            Get
                Return ResourceManager.GetString("WaitResponseExpired", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WaitSince() As String
            Get
                Return ResourceManager.GetString("WaitSince", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WillExpire() As String
            Get
                Return ResourceManager.GetString("WillExpire", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WillExpireRun() As String
            Get
                Return ResourceManager.GetString("WillExpireRun", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WrongIntermediate() As String
            Get
                Return ResourceManager.GetString("WrongIntermediate", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
