Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")> _
Friend Class skin

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("r9sp1.skin", GetType(skin).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property visualStyler1_License() As SkinSoft.VisualStyler.Licensing.VisualStylerLicense
        Get
            Dim obj As Object = ResourceManager.GetObject("visualStyler1.License", resourceCulture)
            Return CType(obj, SkinSoft.VisualStyler.Licensing.VisualStylerLicense)
        End Get
    End Property

    Friend Shared ReadOnly Property visualStyler1_SaveAsResource() As Boolean
        Get
            Dim obj As Object = ResourceManager.GetObject("visualStyler1.SaveAsResource", resourceCulture)
            Return CType(obj, Boolean)
        End Get
    End Property

    Friend Shared ReadOnly Property visualStyler1_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("visualStyler1.TrayLocation", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing, System.Drawing.Point)
            Return CType(obj, System.Drawing.Point)
        End Get
    End Property

    Friend Shared ReadOnly Property visualStyler1_VisualStyle() As String
        Get
            Return ResourceManager.GetString("visualStyler1.VisualStyle", resourceCulture)
        End Get
    End Property
End Class
