Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Class Resource1
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DWR_S02D_Updater.Resource1", GetType(Resource1).Assembly)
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
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property Channel_Plan_CE21_27__V1_150226A() As String
            Get
                Return ResourceManager.GetString("Channel_Plan_CE21_27__V1_150226A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Channel_Plan_CE33_38__V1_130321A() As String
            Get
                Return ResourceManager.GetString("Channel_Plan_CE33_38__V1_130321A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Channel_Plan_CE42_48__V1_130321A() As String
            Get
                Return ResourceManager.GetString("Channel_Plan_CE42_48__V1_130321A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Channel_Plan_CE51_57__V1_130321A() As String
            Get
                Return ResourceManager.GetString("Channel_Plan_CE51_57__V1_130321A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Channel_Plan_J_34B__V1_130321A() As String
            Get
                Return ResourceManager.GetString("Channel_Plan_J_34B__V1_130321A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Channel_Plan_U14_25__V1_130321A() As String
            Get
                Return ResourceManager.GetString("Channel_Plan_U14_25__V1_130321A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Channel_Plan_U30_41__V1_130321A() As String
            Get
                Return ResourceManager.GetString("Channel_Plan_U30_41__V1_130321A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Channel_Plan_U42_51__V1_130321A() As String
            Get
                Return ResourceManager.GetString("Channel_Plan_U42_51__V1_130321A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DWR_S01D_RM_150423A() As String
            Get
                Return ResourceManager.GetString("DWR_S01D_RM_150423A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DWR_S02D_CPU_V1_07_160729A() As String
            Get
                Return ResourceManager.GetString("DWR_S02D_CPU_V1_07_160729A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DWR_S02D_FPGA_150203A() As String
            Get
                Return ResourceManager.GetString("DWR_S02D_FPGA_150203A", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
