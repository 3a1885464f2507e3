Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class RES_program
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("syrora.Setup.RES_program", GetType(RES_program).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        '"<summary>
        '"  Looks up a localized resource of type System.Byte[].
        '"</summary>
        Friend Shared ReadOnly Property syroraGmbH_2025() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("syroraGmbH_2025", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '"<summary>
        '"  Looks up a localized resource of type System.Byte[].
        '"</summary>
        Friend Shared ReadOnly Property certmgr() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("certmgr", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '"<summary>
        '"  Looks up a localized resource of type System.Byte[].
        '"</summary>
        Friend Shared ReadOnly Property GlobalSignCodeSigning_2025() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GlobalSignCodeSigning_2025", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '"<summary>
        '"  Looks up a localized resource of type System.Byte[].
        '"</summary>
        Friend Shared ReadOnly Property GlobalSignRoot_2025() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GlobalSignRoot_2025", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '"<summary>
        '"  Looks up a localized resource of type System.Byte[].
        '"</summary>
        Friend Shared ReadOnly Property lgXLS() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lgXLS", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '"<summary>
        '"  Looks up a localized resource of type System.Byte[].
        '"</summary>
        Friend Shared ReadOnly Property lgXLSB() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("lgXLSB", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '"<summary>
        '"  Looks up a localized resource of type System.Byte[].
        '"</summary>
        Friend Shared ReadOnly Property msvbvm50() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("msvbvm50", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '"<summary>
        '"  Looks up a localized resource of type System.Byte[].
        '"</summary>
        Friend Shared ReadOnly Property Version() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Version", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '"<summary>
        '"  Looks up a localized resource of type System.Byte[].
        '"</summary>
        Friend Shared ReadOnly Property Zertifikat() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Zertifikat", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
    End Class
End Namespace
