Option Strict On
Option Explicit On


Namespace My.ResourcesTray
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class ResourceTrayAnimation
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Sync2PST.ResourceTrayAnimation", GetType(ResourceTrayAnimation).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property sync2pst_1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_10() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_10", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_11() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_11", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_12() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_12", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_3() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_3", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_4() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_4", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_5() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_5", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_6() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_6", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_7() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_7", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_8() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_8", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_9() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_9", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend Shared ReadOnly Property sync2pst_main_failed() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2pst_main_failed", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
    End Class
End Namespace
