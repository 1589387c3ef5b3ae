Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Revit.GARRILOR.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to the CAD import line-weights file.
        '''</summary>
        Friend ReadOnly Property RGV_importlineweights_dwg_default_txt_migrated() As String
            Get
                Return ResourceManager.GetString("RGV_importlineweights_dwg_default_txt_migrated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CheckAll32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckAll32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CheckNone32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckNone32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string (a C# example that CSharpRunner shows).
        '''</summary>
        Friend ReadOnly Property Delete_In_Place_Families() As String
            Get
                Return ResourceManager.GetString("Delete_In_Place_Families", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Electrical_Fixture_Tag__G_() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Electrical_Fixture_Tag__G_", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ElementTaggerTemplates() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ElementTaggerTemplates", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string (a C# example that CSharpRunner shows).
        '''</summary>
        Friend ReadOnly Property Export_List_of_Imported_CAD_Not_Linked() As String
            Get
                Return ResourceManager.GetString("Export_List_of_Imported_CAD_Not_Linked", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string (a C# example that CSharpRunner shows).
        '''</summary>
        Friend ReadOnly Property Export_Revit_Info_and_Element_Parameter_Value() As String
            Get
                Return ResourceManager.GetString("Export_Revit_Info_and_Element_Parameter_Value", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FlagsSmall() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FlagsSmall", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Lighting_Fixture_Tag_Circuit_and_Switch__G_() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lighting_Fixture_Tag_Circuit_and_Switch__G_", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Lighting_Fixture_Tag_Type_Mark__G_() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lighting_Fixture_Tag_Type_Mark__G_", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ManageViews() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ManageViews", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string (a C# example that CSharpRunner shows).
        '''</summary>
        Friend ReadOnly Property OverrideCADLayerStyles() As String
            Get
                Return ResourceManager.GetString("OverrideCADLayerStyles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ParameterSchedulerTemplates() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ParameterSchedulerTemplates", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RoomsToCreate() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RoomsToCreate", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string (a C# example that CSharpRunner shows).
        '''</summary>
        Friend ReadOnly Property Select_Elements_in_View_Located_Below_1_Foot() As String
            Get
                Return ResourceManager.GetString("Select_Elements_in_View_Located_Below_1_Foot", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property View_And_Sheet_Creator_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("View_And_Sheet_Creator_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
    End Module
End Namespace
