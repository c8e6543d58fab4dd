' Shows the wrapper objects behind the current drawing selection in a Windows Forms PropertyGrid,
' keyed by ObjectId. UpdateSelection drops ids that are no longer selected and fetches a Wrapper
' for each new id through WrapperCache. WrapperPropertyGenerator turns each wrapper into a proxy
' built at run time, whose forwarded properties carry grid attributes read from each
' WrapperPropertyAttribute. Grid edits pass through the proxy setter into the wrapper and then its
' innerModified method. Domain-bound properties get a generated TypeConverter subclass that maps
' stored ids to display names, and Option Compare Text makes the string = and <> tests here
' case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Imports WeltaVex.Objects
Imports WeltaVex.Drawing
Imports WeltaVex.UI.Filter
Imports WeltaVex.Database

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.Globalization

Public Class WrapperUserControl

    ''' <summary>
    ''' Maps each displayed ObjectId to its generated proxy, typed Object because the proxy type
    ''' exists only at run time. RefreshGrid hands the values to the grid, and UpdateSelection and
    ''' RemoveObjects compare the keys against the selection.
    ''' </summary>
    Private m_ObjectIds As Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, Object)


    ''' <summary>
    ''' Builds one dynamic class per wrapper type that exposes the wrapper's visible attributed
    ''' properties with PropertyGrid metadata, then instantiates that class around given wrappers.
    ''' </summary>
    Private NotInheritable Class WrapperPropertyGenerator
        ''' <summary>
        ''' Created on first use of Instance, so both type caches below are shared by every caller.
        ''' </summary>
        Private Shared m_instance As WrapperPropertyGenerator = Nothing
        ''' <summary>
        ''' Maps a wrapper's runtime type to its generated proxy type, so each proxy type is emitted
        ''' only once.
        ''' </summary>
        Private myTypes As Dictionary(Of Type, Type)
        ''' <summary>
        ''' Generated converter types keyed by wrapper type name, "_", and the lowercased domain, so
        ''' each wrapper/domain pair emits its converter once.
        ''' </summary>
        Private myTypeConverters As Dictionary(Of String, Type)

        Private Sub New()
            myTypes = New Dictionary(Of Type, Type)
            myTypeConverters = New Dictionary(Of String, Type)
        End Sub

        ''' <summary>
        ''' Creates the generator on first access and returns the same one afterwards.
        ''' </summary>
        Public Shared ReadOnly Property Instance() As WrapperPropertyGenerator
            Get
                If m_instance Is Nothing Then
                    m_instance = New WrapperPropertyGenerator
                End If
                Return m_instance
            End Get
        End Property

        ''' <summary>
        ''' Returns a new proxy whose one constructor argument is w, stored in the public field
        ''' m_Wrapper. The first call for a wrapper type emits the proxy type and later calls reuse
        ''' it. Getters read through to the wrapper, so the grid shows current wrapper values rather
        ''' than a snapshot.
        ''' </summary>
        Public Function CreateWrapperProperty(ByVal w As Wrapper) As Object

            Dim myType As Type = Nothing

            ' The cache is keyed by exact runtime type, so a subclass of a cached wrapper type
            ' still gets its own proxy.
            If myTypes.ContainsKey(w.GetType) Then
                If Not myTypes.TryGetValue(w.GetType, myType) Then
                    myType = Nothing
                End If
            Else
                Dim currentDomain As AppDomain
                currentDomain = AppDomain.CurrentDomain
                Dim myAsmName As New System.Reflection.AssemblyName("WrapperPropertyAssembly")
                ' Each uncached wrapper type gets its own dynamic assembly and module, so the
                ' fixed type name WrapperProperty is defined once per module.
                Dim myAsmBldr As System.Reflection.Emit.AssemblyBuilder = currentDomain.DefineDynamicAssembly(myAsmName, System.Reflection.Emit.AssemblyBuilderAccess.RunAndSave)
                Dim myModBldr As System.Reflection.Emit.ModuleBuilder = myAsmBldr.DefineDynamicModule(myAsmName.Name)
                Dim myTypeBldr As System.Reflection.Emit.TypeBuilder = myModBldr.DefineType("WrapperProperty", Reflection.TypeAttributes.Public)
                ' Every emitted accessor loads this field with Ldfld before calling into the
                ' wrapper.
                Dim myFieldBuilder As System.Reflection.Emit.FieldBuilder = myTypeBldr.DefineField("m_Wrapper", w.GetType, Reflection.FieldAttributes.Public)


                Dim Superclass As Type = Type.GetType("System.Object")
                Dim SuperClassCtor As System.Reflection.ConstructorInfo = Superclass.GetConstructor(New Type() {})
                Dim types() As Type = {w.GetType}
                ' The constructor takes the wrapper type as its single parameter, matching the
                ' one-element argument array passed to Activator.CreateInstance at the end.
                Dim myConstuctor As System.Reflection.Emit.ConstructorBuilder = myTypeBldr.DefineConstructor(Reflection.MethodAttributes.Public, System.Reflection.CallingConventions.Standard, types)

                Dim ctorIL As System.Reflection.Emit.ILGenerator = myConstuctor.GetILGenerator
                ctorIL.Emit(Reflection.Emit.OpCodes.Nop)
                ' Emitted body: call Object's parameterless constructor on this, then store
                ' argument 1 (the wrapper) into m_Wrapper.
                ctorIL.Emit(Reflection.Emit.OpCodes.Ldarg_0)
                ctorIL.Emit(Reflection.Emit.OpCodes.Call, SuperClassCtor)
                ctorIL.Emit(Reflection.Emit.OpCodes.Nop)
                ctorIL.Emit(Reflection.Emit.OpCodes.Ldarg_0)
                ctorIL.Emit(Reflection.Emit.OpCodes.Ldarg_1)
                ctorIL.Emit(Reflection.Emit.OpCodes.Stfld, myFieldBuilder)
                ctorIL.Emit(Reflection.Emit.OpCodes.Nop)
                ctorIL.Emit(Reflection.Emit.OpCodes.Ret)

                'WrapperProperty custom atributum...
                'Get Props
                Dim modifyFunctionInfo As System.Reflection.MethodInfo = w.GetType().GetMethod("innerModified", New Type() {})
                ' All public properties are scanned. Only those carrying WrapperPropertyAttribute
                ' with Visible = True become proxy properties, so everything else never reaches
                ' the grid.
                Dim myProperties() As System.Reflection.PropertyInfo = w.GetType.GetProperties
                For Each curProp In myProperties
                    Dim WrapProperty As WrapperPropertyAttribute = CType(Attribute.GetCustomAttribute(curProp, GetType(WrapperPropertyAttribute)), WrapperPropertyAttribute)
                    If Not WrapProperty Is Nothing Then
                        If WrapProperty.Visible = True Then


                            Dim PropertyName As String = curProp.Name
                            ' The proxy property keeps the wrapper property's name and type, so
                            ' values pass between them without conversion.
                            Dim PropertyBldr As Reflection.Emit.PropertyBuilder = myTypeBldr.DefineProperty(PropertyName, Reflection.PropertyAttributes.HasDefault, curProp.PropertyType, Nothing)
                            Dim GetSetAttr As Reflection.MethodAttributes = Reflection.MethodAttributes.Public Or Reflection.MethodAttributes.SpecialName

                            'Get Accessor(s)
                            If curProp.CanRead Then

                                Dim methodGet As Reflection.Emit.MethodBuilder = myTypeBldr.DefineMethod("get_" + curProp.Name, GetSetAttr, curProp.PropertyType, Type.EmptyTypes)

                                Dim MethodGetIL = methodGet.GetILGenerator
                                Dim plblMyProperty As Reflection.Emit.Label = MethodGetIL.DefineLabel
                                ' Non-Double properties, and Doubles with Digits = -1, get a plain
                                ' pass-through getter: load m_Wrapper, call the wrapper's getter,
                                ' and return its result.
                                If curProp.PropertyType IsNot GetType(Double) OrElse WrapProperty.Digits = -1 Then
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Nop)
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Ldarg_0)
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Ldfld, myFieldBuilder)
                                    MethodGetIL.EmitCall(Reflection.Emit.OpCodes.Callvirt, curProp.GetGetMethod(), Nothing)
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Ret)
                                Else
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Nop)
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Ldarg_0)
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Ldfld, myFieldBuilder)
                                    MethodGetIL.EmitCall(Reflection.Emit.OpCodes.Callvirt, curProp.GetGetMethod(), Nothing)
                                    ' Doubles with Digits set are rounded on every read by
                                    ' Math.Round(Double, Integer), which rounds midpoints to even.
                                    ' With Digits 2, 3.14159 shows as 3.14 and 0.125 as 0.12.
                                    ' Digits must lie in 0 to 15, the range Math.Round accepts, or
                                    ' the getter throws when the grid reads it.
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Ldc_I4, WrapProperty.Digits)
                                    Dim mi As Reflection.MethodInfo = GetType(Math).GetMethod("Round", {GetType(Double), GetType(Integer)})
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Call, mi)
                                    MethodGetIL.Emit(Reflection.Emit.OpCodes.Ret)
                                End If

                                PropertyBldr.SetGetMethod(methodGet)
                            End If

                            'Set Accessor(s)
                            If curProp.CanWrite = True Then

                                ' Read-only wrapper properties get no setter here, and the
                                ' ReadOnlyAttribute added below also marks them read-only in the
                                ' grid.
                                Dim methodSet As Reflection.Emit.MethodBuilder = myTypeBldr.DefineMethod("set_" + curProp.Name, GetSetAttr, Nothing, New Type() {curProp.PropertyType})

                                Dim MethodSetIL = methodSet.GetILGenerator
                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Nop)
                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Ldarg_0)
                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Ldfld, myFieldBuilder)
                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Ldarg_1)

                                ' Setter: load m_Wrapper and the incoming value (argument 1), then
                                ' call the wrapper's own setter.
                                MethodSetIL.EmitCall(Reflection.Emit.OpCodes.Callvirt, curProp.GetSetMethod(), Nothing)
                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Nop)
                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Ldarg_0)
                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Ldfld, myFieldBuilder)


                                ' The wrapper's parameterless innerModified is then called, so
                                ' each grid edit is followed by the wrapper's change notification.
                                ' The wrapper type must declare it publicly; otherwise
                                ' modifyFunctionInfo is Nothing and EmitCall throws while the
                                ' first writable property is being built.
                                MethodSetIL.EmitCall(Reflection.Emit.OpCodes.Callvirt, modifyFunctionInfo, Nothing)
                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Nop)

                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Nop)
                                MethodSetIL.Emit(Reflection.Emit.OpCodes.Ret)


                                PropertyBldr.SetSetMethod(methodSet)

                            End If
                            'Define Browsable atrribute
                            AddAttributeToPropertyBld(PropertyBldr, GetType(BrowsableAttribute), New Type() {GetType(Boolean)}, New Object() {True})
                            'Define DefaultValue
                            If curProp.PropertyType Is GetType(String) Then
                                ' String properties get DefaultValue(""), so the grid treats an
                                ' empty string as the default value and can reset to it.
                                AddAttributeToPropertyBld(PropertyBldr, GetType(DefaultValueAttribute), New Type() {GetType(Object)}, New Object() {""})
                            End If
                            'Define Category
                            If WrapProperty.Category <> "" Then
                                ' An empty Category leaves the property in the grid's default
                                ' group.
                                AddAttributeToPropertyBld(PropertyBldr, GetType(CategoryAttribute), New Type() {GetType(String)}, New String() {WrapProperty.Category.ToString})
                            End If


                            'Define ReadOnly
                            AddAttributeToPropertyBld(PropertyBldr, GetType(ReadOnlyAttribute), New Type() {GetType(Boolean)}, New Object() {Not curProp.CanWrite})
                            'Define Description
                            If WrapProperty.Description <> "" Then
                                AddAttributeToPropertyBld(PropertyBldr, GetType(DescriptionAttribute), New Type() {GetType(String)}, New String() {WrapProperty.Description})
                            End If

                            'Define DisplayName
                            Dim disName As String = WrapProperty.Name

                            ' An empty Name on the attribute falls back to the property's own name
                            ' for DisplayName.
                            If disName = "" Then
                                disName = curProp.Name
                            End If

                            AddAttributeToPropertyBld(PropertyBldr, GetType(DisplayNameAttribute), New Type() {GetType(String)}, New String() {disName})


                            'Define Domain TypeConverter
                            If WrapProperty.Domain <> "" Then
                                ' A converter is attached only when the lowercased domain is a
                                ' table known to DatabaseManager. Otherwise the property keeps its
                                ' default converter.
                                If DatabaseManager.Instance.Tables.Contains(WrapProperty.Domain.ToLower) Then

                                    Dim tc As Type = Nothing
                                    ' Example: a wrapper class Foo with Domain "Bar" gives the key
                                    ' "Foo_bar".
                                    Dim typeconvName As String = w.GetType.Name + "_" + WrapProperty.Domain.ToLower
                                    If Not myTypeConverters.ContainsKey(typeconvName) Then
                                        Dim myNestedTypeBldr As Reflection.Emit.TypeBuilder

                                        Dim myConstructorInfo As System.Reflection.ConstructorInfo
                                        ' "namelang" in any case selects TypeIdTypeConverter,
                                        ' which looks names up by id. Any other domain selects
                                        ' DomainTypeConverter, which reads the whole table in its
                                        ' constructor.
                                        If WrapProperty.Domain.ToLower.Equals("namelang") Then
                                            myNestedTypeBldr = myModBldr.DefineType("WarpperDomainTypeConverter_" + WrapProperty.Domain, System.Reflection.TypeAttributes.Public, GetType(TypeIdTypeConverter))
                                            myConstructorInfo = GetType(TypeIdTypeConverter).GetConstructor(New Type() {GetType(String)})

                                        Else
                                            myNestedTypeBldr = myModBldr.DefineType("WarpperDomainTypeConverter_" + WrapProperty.Domain, System.Reflection.TypeAttributes.Public, GetType(DomainTypeConverter))
                                            myConstructorInfo = GetType(DomainTypeConverter).GetConstructor(New Type() {GetType(String)})
                                        End If

                                        ' The generated converter gets a parameterless
                                        ' constructor, so it can be created with no arguments, and
                                        ' it passes the domain as a constant to the base (String)
                                        ' constructor.
                                        Dim myNestedConstuctor As System.Reflection.Emit.ConstructorBuilder = myNestedTypeBldr.DefineConstructor(Reflection.MethodAttributes.Public, System.Reflection.CallingConventions.Standard, New Type() {})

                                        Dim myNestedCTorIL = myNestedConstuctor.GetILGenerator
                                        myNestedCTorIL.Emit(Reflection.Emit.OpCodes.Nop)
                                        myNestedCTorIL.Emit(Reflection.Emit.OpCodes.Ldarg_0)
                                        ' The attribute's Domain text is baked in as written, not
                                        ' lowercased. DomainTypeConverter lowercases it itself for
                                        ' the table lookup.
                                        myNestedCTorIL.Emit(Reflection.Emit.OpCodes.Ldstr, WrapProperty.Domain)
                                        myNestedCTorIL.Emit(Reflection.Emit.OpCodes.Call, myConstructorInfo)
                                        myNestedCTorIL.Emit(Reflection.Emit.OpCodes.Nop)
                                        myNestedCTorIL.Emit(Reflection.Emit.OpCodes.Nop)
                                        myNestedCTorIL.Emit(Reflection.Emit.OpCodes.Ret)
                                        ' The converter type is finished before the proxy type, in
                                        ' the same dynamic module.
                                        tc = myNestedTypeBldr.CreateType


                                        myTypeConverters.Add(typeconvName, tc)
                                    Else
                                        tc = myTypeConverters.Item(typeconvName)
                                    End If

                                    ' The converter is referenced by its full type name string,
                                    ' not by a Type object.
                                    AddAttributeToPropertyBld(PropertyBldr, GetType(TypeConverterAttribute), New Type() {GetType(String)}, New String() {tc.FullName})

                                End If
                            End If


                        End If
                    End If
                Next


                ' The type is finished and cached only after all properties are defined. A failure
                ' inside the loop leaves nothing cached, so the next call starts over.
                myType = myTypeBldr.CreateType
                myTypes.Add(w.GetType, myType)
            End If

            ' myType is Nothing here only if a cached entry was Nothing. Otherwise a fresh proxy
            ' wrapping w is returned.
            If Not myType Is Nothing Then
                Return Activator.CreateInstance(myType, New Object() {w})
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Finds the attribute constructor whose parameters match types and attaches an instance
        ''' built from args to the property. The two arrays must line up, e.g.
        ''' DisplayNameAttribute(String) with the display text.
        ''' </summary>
        Private Sub AddAttributeToPropertyBld(ByVal pBld As System.Reflection.Emit.PropertyBuilder, ByVal Attr As Type, ByVal types() As Type, ByVal args() As Object)
            Dim NameAttrCtor As System.Reflection.ConstructorInfo = Attr.GetConstructor(types)
            Dim NameAttr As System.Reflection.Emit.CustomAttributeBuilder = New System.Reflection.Emit.CustomAttributeBuilder(NameAttrCtor, args)
            pBld.SetCustomAttribute(NameAttr)

        End Sub
    End Class

    ''' <summary>
    ''' With several selected objects, the PropertyGrid shows only the properties common to all of
    ''' them, so mixing wrapper types narrows what is editable. One object shows a fixed text, and
    ''' more show the count, e.g. 3 gives "3 objektum kiválasztva". An empty map clears both the
    ''' grid and the text.
    ''' </summary>
    Private Sub RefreshGrid()
        If m_ObjectIds.Count > 0 Then
            ' The VB upper bound is Count - 1, so the array holds exactly Count proxies.
            Dim SelectedWrapper(m_ObjectIds.Count - 1) As Object
            m_ObjectIds.Values.CopyTo(SelectedWrapper, 0)

            PropertyGrid.SelectedObjects = SelectedWrapper
            PropertyGrid.ExpandAllGridItems()

            If m_ObjectIds.Count = 1 Then
                SelectedTextBox.Text = "1 objektum kiválasztva"
            Else
                SelectedTextBox.Text = String.Format("{0} objektum kiválasztva", m_ObjectIds.Count)
            End If
        Else
            PropertyGrid.SelectedObjects = Nothing
            SelectedTextBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Syncs with a new selection in two passes: first drop ids missing from objs, then add proxies
    ''' for newly selected ids. Ids already shown keep their existing proxy, and the grid refreshes
    ''' only when something changed.
    ''' </summary>
    Public Sub UpdateSelection(ByVal objs As SelectionSet)
        Dim refresh As Boolean = False

        ' Keys are copied first because removing entries while enumerating Keys would throw. An
        ' empty map gives upper bound -1, which is an empty array.
        Dim ObjectIdsArray(m_ObjectIds.Keys.Count - 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        m_ObjectIds.Keys.CopyTo(ObjectIdsArray, 0)

        For Each curId In ObjectIdsArray
            ' IndexOf returns -1 when this id is absent from the new selection.
            If -1 = Array.IndexOf(objs.GetObjectIds, curId) Then
                m_ObjectIds.Remove(curId)
                refresh = True
            End If
        Next


        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = DrawingManager.Instance.Document

        For Each curSelected As SelectedObject In objs
            If Not m_ObjectIds.ContainsKey(curSelected.ObjectId) Then
                Dim wList As Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, Wrapper) = New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, Wrapper)
                ' A cache started here is aborted in Finally, so it lasts for this one Retrieve
                ' only. A cache that was already active is left as it was.
                Dim WasCached As Boolean = WrapperCache.Instance.isCached(doc)

                If Not WasCached Then WrapperCache.Instance.StartCache(doc)
                Try
                    Dim w As Wrapper = WrapperCache.Instance.Retrieve(doc, curSelected.ObjectId, False)
                    ' Ids without a wrapper are never added to the map, so each later
                    ' UpdateSelection tries them again.
                    If Not w Is Nothing Then
                        wList.Add(curSelected.ObjectId, w)
                        refresh = True
                    End If
                Finally
                    If Not WasCached Then WrapperCache.Instance.AbortCache(doc)
                End Try

                For Each curobjectid In wList.Keys

                    Dim WrapperInstance As Wrapper = CType(wList.Item(curobjectid), Wrapper)
                    ' wList holds at most this one id, so each new wrapper gets exactly one proxy.
                    m_ObjectIds.Add(curobjectid, WrapperPropertyGenerator.Instance.CreateWrapperProperty(WrapperInstance))
                Next
            End If
        Next

        If refresh Then RefreshGrid()
    End Sub
    ''' <summary>
    ''' Removes only ids that are both shown and in objs. Other ids are ignored, and the grid
    ''' refreshes only if something was removed.
    ''' </summary>
    Public Sub RemoveObjects(ByVal objs As SelectionSet)
        Dim refresh As Boolean = False
        For Each curSelected As SelectedObject In objs
            If m_ObjectIds.ContainsKey(curSelected.ObjectId) Then
                m_ObjectIds.Remove(curSelected.ObjectId)
                refresh = True
            End If
        Next

        If refresh Then
            RefreshGrid()
        End If
    End Sub
    ''' <summary>
    ''' Clears the grid and the map directly, without RefreshGrid, so SelectedTextBox keeps its
    ''' previous text until the next refresh.
    ''' </summary>
    Public Sub ClearObjects()
        PropertyGrid.SelectedObjects = Nothing
        m_ObjectIds.Clear()
    End Sub

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_ObjectIds = New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, Object)
    End Sub

    ''' <summary>
    ''' Display-only converter for "namelang" domains: it turns the stored value into a type name
    ''' via DatabaseManager.GetTypeNameById. It offers no dropdown and no conversion from text, so
    ''' the grid cannot change the value by typing.
    ''' </summary>
    Class TypeIdTypeConverter
        Inherits TypeConverter

        ''' <summary>
        ''' Domain is accepted to match the constructor the generated subclass calls, but it is not
        ''' stored.
        ''' </summary>
        Sub New(ByVal Domain As String)
        End Sub

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return False
        End Function

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            Return destinationType Is GetType(String)
        End Function
        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            ' Returns GetTypeNameById's result whatever destinationType is; CanConvertTo limits it
            ' to String.
            value = DatabaseManager.Instance.GetTypeNameById(value)
            Return value
        End Function
    End Class

    ''' <summary>
    ''' Converter for lookup-table domains. It reads parallel Values and Names lists from the table
    ''' once, offers Values as the dropdown, and converts between a value and its name by shared
    ''' index.
    ''' </summary>
    Class DomainTypeConverter
        Inherits TypeConverter

        Private m_Domain As String
        Private Names As List(Of Object)
        Private Values As List(Of Object)

        ''' <summary>
        ''' For each row that has an id field, the id goes into Values and the name, or Nothing,
        ''' into Names at the same index, so the two lists stay parallel.
        ''' </summary>
        Sub New(ByVal Domain As String)

            m_Domain = Domain

            Values = New List(Of Object)
            Names = New List(Of Object)
            Dim myDomain As Table = DatabaseManager.Instance.Tables.Item(Domain.ToLower)

            myDomain.First()
            While Not myDomain.Eof
                Dim typeid As Field = Nothing
                typeid = myDomain.Fields.FieldByName("typeid")
                If typeid Is Nothing Then typeid = myDomain.Fields.FieldByName("id")
                ' Under Option Compare Text these three domain names match in any case, and for
                ' them "id" is used even when a "typeid" column exists.
                If Domain = "ManifoldBox" Or Domain = "FloorHeatingMixing" Or Domain = "FixHold" Then typeid = myDomain.Fields.FieldByName("id")
                If Not typeid Is Nothing Then
                    Values.Add(typeid.Value)
                    Dim typename As Field = Nothing

                    ' Name columns are tried in order: language-specific "name" via
                    ' FieldByNameLang, then "HUN", "value" and "typeid". A row with none of them,
                    ' or a Nothing value, gets a Nothing name.
                    typename = myDomain.Fields.FieldByNameLang("name")

                    If typename Is Nothing Then
                        typename = myDomain.Fields.FieldByName("HUN")
                    End If

                    If typename Is Nothing Then
                        typename = myDomain.Fields.FieldByName("value")
                    End If

                    If typename Is Nothing Then
                        typename = myDomain.Fields.FieldByName("typeid")
                    End If

                    If typename IsNot Nothing Then
                        If Not typename.Value Is Nothing Then
                            Names.Add(typename.Value.ToString)
                        Else
                            Names.Add(Nothing)
                        End If
                    Else
                        Names.Add(Nothing)
                    End If

                End If
                myDomain.Next()
            End While

        End Sub

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' The dropdown holds raw Values; the grid shows each one through ConvertTo, so the user
        ''' sees names.
        ''' </summary>
        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Dim vals As New TypeConverter.StandardValuesCollection(Values)
            Return vals
        End Function

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            ' Matches the string with Equals, which is case-sensitive and unaffected by Option
            ' Compare Text. With duplicate names the first row wins, and an unknown string returns
            ' Nothing.
            If Names.Contains(value) Then
                Dim i As Int32 = Names.IndexOf(value)
                If i <> -1 Then Return Values.Item(i)
            End If
            Return Nothing
        End Function

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            Return destinationType Is GetType(String)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            ' Values are matched with Equals, so the wrapper's value must have the same type as
            ' the table's id field. A boxed Integer 5 does not equal a boxed Long 5, and no match
            ' returns Nothing.
            If Values.Contains(value) Then
                Dim i As Int32 = Values.IndexOf(value)
                If i <> -1 Then Return Names.Item(i)
            End If
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Sets a wrapper value under an empty name, then calls Modified with the current drawing
    ''' document: a write followed by a notification.
    ''' </summary>
    Class test
        Sub setvalue(ByVal w As Wrapper, ByVal value As Object)

            w.SetValue("", value)
            w.Modified(DrawingManager.Instance.Document)
        End Sub

    End Class


  
End Class
