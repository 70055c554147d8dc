Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LorvoVex.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GreenCheck100() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GreenCheck100", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Microsoft_Win32_TaskScheduler() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Microsoft_Win32_TaskScheduler", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RFInstallerClean() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RFInstallerClean", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RFTico() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RFTico", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ZenvaRex_Projects_Logo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZenvaRex_Projects_Logo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property ZenvaRexLogo_256() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ZenvaRexLogo_256", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ZenvaRexLogo_2561() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZenvaRexLogo_2561", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property vijaya() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("vijaya", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property vijayab() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("vijayab", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property _2027AddIns() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_2027AddIns", resourceCulture),Byte())
            End Get
        End Property
        
        Friend ReadOnly Property _2027Bridge() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_2027Bridge", resourceCulture),Byte())
            End Get
        End Property
        
        Friend ReadOnly Property _2027ParameterXfmr() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_2027ParameterXfmr", resourceCulture),Byte())
            End Get
        End Property
        
        Friend ReadOnly Property _2027Ribbon() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_2027Ribbon", resourceCulture),Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Microsoft_CodeAnalysis() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Microsoft_CodeAnalysis", resourceCulture),Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Microsoft_CodeAnalysis_CSharp() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Microsoft_CodeAnalysis_CSharp", resourceCulture),Byte())
            End Get
        End Property
        
        Friend ReadOnly Property WelvoRia() As Byte()
            Get
                Return CType(ResourceManager.GetObject("WelvoRia", resourceCulture),Byte())
            End Get
        End Property
        
        Friend ReadOnly Property LorvoVexUserGuide() As Byte()
            Get
                Return CType(ResourceManager.GetObject("LorvoVexUserGuide", resourceCulture),Byte())
            End Get
        End Property
        
        Friend ReadOnly Property WelvoRiaHelp() As String
            Get
                Return ResourceManager.GetString("WelvoRiaHelp", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property appstore_combined_min() As String
            Get
                Return ResourceManager.GetString("appstore_combined_min", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mqdefault() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mqdefault", resourceCulture),System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property mqdefault_1_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mqdefault_1_", resourceCulture),System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property mqdefault_2_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mqdefault_2_", resourceCulture),System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property mqdefault_3_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mqdefault_3_", resourceCulture),System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property resized_5a683c65_cade_40b7_b128_a94a48d22d7d_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("resized_5a683c65_cade_40b7_b128_a94a48d22d7d_", resourceCulture),System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
