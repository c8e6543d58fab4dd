' Interop declarations of the sheet-set types that AcSmComponents.tlh.vb lacks, declared the same way
' and holding only the members the plug-in calls. The CoClass attributes name the host stand-in
' classes in stubs/SheetSet, so New on these interfaces creates them.

Namespace Global.ACSMCOMPONENTS19Lib

''' <summary>
''' Declares no members; it is the base of the property bag and value interfaces and the owner type
''' that InitNew takes.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("4B3834D1-5062-4A10-8931-01AEFC90E141"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmPersist
End Interface


<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("6C98D646-D014-4CBD-8548-07EE1909B18D"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmObjectId
    Function GetHandle() As String
End Interface


''' <summary>
''' In an IUnknown-based ComImport interface, methods map to native vtable slots in declaration
''' order, so the members here must not be reordered and new ones must not be inserted between them.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("D532901A-208A-4A6B-9517-9CBEA4542B55"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmSubset
    Inherits IAcSmComponent
    Function GetDesc() As String
    Sub SetDesc(ByVal desc As String)
    ''' <summary>
    ''' Getters return the class-named interface while setters take the I-prefixed one, and each
    ''' class-named interface inherits its I-interface, so a value read here can be passed straight
    ''' back to a setter.
    ''' </summary>
    Function GetNewSheetLocation() As AcSmFileReference
    Sub SetNewSheetLocation(ByVal fileRef As IAcSmFileReference)
    Function GetDefDwtLayout() As AcSmAcDbLayoutReference
    Sub SetDefDwtLayout(ByVal layoutRef As IAcSmAcDbLayoutReference)
    ''' <summary>
    ''' AddNewSheet and CreateSubset create the new component inside this subset and return it; they
    ''' are how AcSmSheet and AcSmSubset objects are obtained, since those interfaces have no
    ''' CoClass.
    ''' </summary>
    Function AddNewSheet(ByVal name As String, ByVal desc As String) As AcSmSheet
    Sub InsertComponent(ByVal newComponent As IAcSmComponent, ByVal beforeComponent As IAcSmComponent)
    Sub RemoveSheet(ByVal sheet As IAcSmSheet)
    Function CreateSubset(ByVal name As String, ByVal desc As String) As AcSmSubset
    Sub RemoveSubset(ByVal subset As IAcSmSubset)
    Function GetSheetEnumerator() As IAcSmEnumComponent
End Interface


''' <summary>
''' Adds no members; it has its own Guid and is the type that subset-returning methods give back.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("7C607478-A7FA-4822-966C-130332774884"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface AcSmSubset
    Inherits IAcSmSubset
End Interface


''' <summary>
''' A sheet set inherits every subset method, so sheets and subsets are added at its top level with
''' the same calls.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("41CB1F1C-1872-4D8B-B9FF-1E9DEAB1EE45"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmSheetSet
    Inherits IAcSmSubset
End Interface


<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("3F4A4255-A2E9-45F4-B025-D2FE187A6789"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface AcSmSheetSet
    Inherits IAcSmSheetSet
End Interface


''' <summary>
''' Title and number are only written through this interface; GetLayout returns the layout reference
''' the sheet points to.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("937C460C-A016-4877-9F6E-BD9A7B89A8CA"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmSheet
    Inherits IAcSmComponent
    Function GetDesc() As String
    Sub SetTitle(ByVal title As String)
    Sub SetNumber(ByVal number As String)
    Function GetLayout() As AcSmAcDbLayoutReference
End Interface


<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("1E3665F1-DCED-4340-A6B0-96186AAC416E"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface AcSmSheet
    Inherits IAcSmSheet
End Interface


''' <summary>
''' LockDb and UnlockDb take the same locking object, and the commit flag of UnlockDb decides
''' whether edits made while locked are kept.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("6116EB3A-DF8E-4168-BE23-4E2226C62A4B"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmDatabase
    Function GetLockStatus() As AcSmLockStatus
    Sub LockDb(ByVal lockingObject As Object)
    Sub UnlockDb(ByVal lockingObject As Object, ByVal commit As Boolean)
    ''' <summary>
    ''' The sheet set, the root of the hierarchy, is reached from a database that the manager opened
    ''' or created.
    ''' </summary>
    Function GetSheetSet() As AcSmSheetSet
End Interface


<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("0C1F0D03-8628-4B1B-AEBE-CE8D883D76F9"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface AcSmDatabase
    Inherits IAcSmDatabase
End Interface


''' <summary>
''' Databases are handed out by file name and closed again through this manager's Close.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("624B4446-9619-4139-A1EF-F217270657D1"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmSheetSetMgr
    Function CreateDatabase(ByVal fileName As String, ByVal templateFileName As String, ByVal alwaysCreate As Boolean) As AcSmDatabase
    Function OpenDatabase(ByVal fileName As String, ByVal failIfAlreadyOpen As Boolean) As AcSmDatabase
    Sub Close(ByVal database As AcSmDatabase)
End Interface


''' <summary>
''' One of four interfaces here with a CoClass, with AcSmFileReference, AcSmAcDbLayoutReference and
''' AcSmCustomPropertyValue; the other types come from calls, not New.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("302C80F6-4E20-4F33-9909-839A7FC9050D"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), System.Runtime.InteropServices.CoClass(GetType(AcSmSheetSetMgrClass))> _
Public Interface AcSmSheetSetMgr
    Inherits IAcSmSheetSetMgr
End Interface


''' <summary>
''' Creatable with New, which gives a file reference to pass to SetNewSheetLocation.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("D9FD21B9-47A6-490B-83A7-E6D30A8E7B3D"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), System.Runtime.InteropServices.CoClass(GetType(AcSmFileReferenceClass))> _
Public Interface AcSmFileReference
    Inherits IAcSmFileReference
End Interface


''' <summary>
''' Adds GetFileName and SetName on top of the file reference it inherits.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("81019A27-4504-484B-9BD0-DDBE8AFD5894"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmAcDbLayoutReference
    Inherits IAcSmFileReference
    Function GetFileName() As String
    Sub SetName(ByVal name As String)
End Interface


<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("7F439C6F-3DF8-4A1A-BCD5-77873F188A0D"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), System.Runtime.InteropServices.CoClass(GetType(AcSmAcDbLayoutReferenceClass))> _
Public Interface AcSmAcDbLayoutReference
    Inherits IAcSmAcDbLayoutReference
End Interface


''' <summary>
''' Properties are read and written by name, and each value is an AcSmCustomPropertyValue object
''' rather than a bare value.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("52F3D1A6-5537-4235-89B3-390F47D1B092"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmCustomPropertyBag
    Inherits IAcSmPersist
    Function GetProperty(ByVal name As String) As AcSmCustomPropertyValue
    Sub SetProperty(ByVal name As String, ByVal value As AcSmCustomPropertyValue)
End Interface


<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("E88AA206-4D20-41FC-8F12-F694FA1BD2AB"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface AcSmCustomPropertyBag
    Inherits IAcSmCustomPropertyBag
End Interface


<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("8F90DAAA-F813-4AB8-A1C8-266EA8A70CB9"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmCustomPropertyValue
    Inherits IAcSmPersist
    ''' <summary>
    ''' The owner parameter is an IAcSmPersist, and a property bag qualifies because
    ''' IAcSmCustomPropertyBag inherits IAcSmPersist.
    ''' </summary>
    Sub InitNew(ByVal owner As IAcSmPersist)
    Sub SetFlags(ByVal flags As PropertyFlags)
    ''' <summary>
    ''' Values pass as Object, which COM interop marshals as a VARIANT whose type follows the .NET
    ''' type of the value passed.
    ''' </summary>
    Sub SetValue(ByVal value As Object)
    Function GetValue() As Object
End Interface


''' <summary>
''' Creatable with New, which is how a value is obtained to hand to a bag's SetProperty.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("420824EA-B950-44E6-87E1-0E5A689F9B04"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), System.Runtime.InteropServices.CoClass(GetType(AcSmCustomPropertyValueClass))> _
Public Interface AcSmCustomPropertyValue
    Inherits IAcSmCustomPropertyValue
End Interface

End Namespace
