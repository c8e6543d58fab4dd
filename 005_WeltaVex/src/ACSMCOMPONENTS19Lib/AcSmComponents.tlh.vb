' Declares COM interop types for sheet set components: two enums, a component interface, a
' component enumerator and a file reference interface. The interfaces use IUnknown layout, so
' callers reach each method by its slot in declaration order, and reordering or inserting members
' would make calls land on the wrong native method. TypeIdentifier marks each type for type
' equivalence with the library named in its attributes.
Imports WeltaVex
Imports System.Runtime.InteropServices

Namespace Global.ACSMCOMPONENTS19Lib
<TypeIdentifier("7751e387-b430-4322-be1e-217e87d577e2", "ACSMCOMPONENTS19Lib.AcSmLockStatus"), Guid("15469FDA-7ADB-4ACE-AADB-45460E93B170")> _
Public Enum AcSmLockStatus
    ''' <summary>
    ''' UnLocked is zero and each other member is a distinct bit, so several states could be
    ''' combined with Or and tested with And.
    ''' </summary>
    AcSmLockStatus_UnLocked = 0
    AcSmLockStatus_Locked_Local = 1
    AcSmLockStatus_Locked_Remote = 2
    AcSmLockStatus_Locked_ReadOnly = 4
    AcSmLockStatus_Locked_NotConnected = 8
    AcSmLockStatus_Locked_AccessDenied = 16
End Enum

<TypeIdentifier("7751e387-b430-4322-be1e-217e87d577e2", "ACSMCOMPONENTS19Lib.PropertyFlags")> _
Public Enum PropertyFlags
    ''' <summary>
    ''' Each nonzero member is a distinct bit, so members combine with Or; EMPTY means no bit is
    ''' set.
    ''' </summary>
    EMPTY = 0
    CUSTOM_SHEETSET_PROP = 1
    CUSTOM_SHEET_PROP = 2
    CUSTOM_SUBSET_PROP = 4
    IS_CHILD = 8
End Enum

<ComImport(), Guid("7F913E91-AF0C-44F3-ABA1-C4A4ECB53B05"), TypeIdentifier(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmComponent
    Inherits IAcSmPersist
    Function GetTypeName() As <MarshalAs(UnmanagedType.BStr)> String
    Function GetObjectId() As <MarshalAs(UnmanagedType.Interface)> IAcSmObjectId
    Function GetName() As <MarshalAs(UnmanagedType.BStr)> String
    Sub SetName(<[In]> <MarshalAs(UnmanagedType.BStr)> ByVal name As String)
    Function GetCustomPropertyBag() As <MarshalAs(UnmanagedType.Interface)> AcSmCustomPropertyBag

End Interface


<ComImport(), Guid("2E71D394-1AF7-4ABB-8864-666B709CDAA6"), TypeIdentifier(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmEnumComponent
    Function [Next]() As <MarshalAs(UnmanagedType.Interface)> IAcSmComponent

End Interface


<ComImport(), Guid("1FE1E2EE-EDCF-45E6-9824-EB48A0505C60"), TypeIdentifier(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IAcSmFileReference
    Inherits IAcSmPersist
    ''' <summary>
    ''' pOwner is the persist object that the new reference is initialised against.
    ''' </summary>
    Sub InitNew(<[In]> <MarshalAs(UnmanagedType.Interface)> ByVal pOwner As IAcSmPersist)
    Sub SetFileName(<[In]> <MarshalAs(UnmanagedType.BStr)> ByVal pValue As String)

End Interface
End Namespace
