Option Strict On
Option Explicit On

Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.3")>  _
        Public Property NumericUpDownInitialWeights() As Double
            Get
                Return CType(Me("NumericUpDownInitialWeights"),Double)
            End Get
            Set
                Me("NumericUpDownInitialWeights") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property ArrayClusterizerFunction() As Integer
            Get
                Return CType(Me("ArrayClusterizerFunction"),Integer)
            End Get
            Set
                Me("ArrayClusterizerFunction") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
        Public Property NumericUpDownEpochs() As Long
            Get
                Return CType(Me("NumericUpDownEpochs"),Long)
            End Get
            Set
                Me("NumericUpDownEpochs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property NumericUpDownClusters() As Long
            Get
                Return CType(Me("NumericUpDownClusters"),Long)
            End Get
            Set
                Me("NumericUpDownClusters") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property NumericUpDownStartLearningRadius() As Long
            Get
                Return CType(Me("NumericUpDownStartLearningRadius"),Long)
            End Get
            Set
                Me("NumericUpDownStartLearningRadius") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.5")>  _
        Public Property NumericUpDownSrartLearningRate() As Double
            Get
                Return CType(Me("NumericUpDownSrartLearningRate"),Double)
            End Get
            Set
                Me("NumericUpDownSrartLearningRate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CheckBoxDrawCharts() As Boolean
            Get
                Return CType(Me("CheckBoxDrawCharts"),Boolean)
            End Get
            Set
                Me("CheckBoxDrawCharts") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property CheckBoxSaveSettings() As Boolean
            Get
                Return CType(Me("CheckBoxSaveSettings"),Boolean)
            End Get
            Set
                Me("CheckBoxSaveSettings") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property CheckBoxSaveRangeValues() As Boolean
            Get
                Return CType(Me("CheckBoxSaveRangeValues"),Boolean)
            End Get
            Set
                Me("CheckBoxSaveRangeValues") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("396, 289")>  _
        Public Property ClustirizerFormSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("ClustirizerFormSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("ClustirizerFormSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property ClustirizerFormLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("ClustirizerFormLocation"),Global.System.Drawing.Point)
            End Get
            Set
                Me("ClustirizerFormLocation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property InputRange() As String
            Get
                Return CType(Me("InputRange"),String)
            End Get
            Set
                Me("InputRange") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property OutputRange() As String
            Get
                Return CType(Me("OutputRange"),String)
            End Get
            Set
                Me("OutputRange") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("en")>  _
        Public Property Language() As Global.System.Globalization.CultureInfo
            Get
                Return CType(Me("Language"),Global.System.Globalization.CultureInfo)
            End Get
            Set
                Me("Language") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CheckBoxAutomatically() As Boolean
            Get
                Return CType(Me("CheckBoxAutomatically"),Boolean)
            End Get
            Set
                Me("CheckBoxAutomatically") = value
            End Set
        End Property
    End Class
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.ClusterizerXLLibrary.My.MySettings
            Get
                Return Global.ClusterizerXLLibrary.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
