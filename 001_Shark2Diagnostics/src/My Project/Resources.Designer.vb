Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Shark2Diagnostics.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        Friend ReadOnly Property LabelRawX() As String
            Get
                Return ResourceManager.GetString("LabelRawX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelRawY() As String
            Get
                Return ResourceManager.GetString("LabelRawY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelLowPassX() As String
            Get
                Return ResourceManager.GetString("LabelLowPassX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelLowPassY() As String
            Get
                Return ResourceManager.GetString("LabelLowPassY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelBandPassX() As String
            Get
                Return ResourceManager.GetString("LabelBandPassX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelBandPassY() As String
            Get
                Return ResourceManager.GetString("LabelBandPassY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelSpeed() As String
            Get
                Return ResourceManager.GetString("LabelSpeed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelAdjustMicroX() As String
            Get
                Return ResourceManager.GetString("LabelAdjustMicroX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelAdjustMicroY() As String
            Get
                Return ResourceManager.GetString("LabelAdjustMicroY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelAdjustFineX() As String
            Get
                Return ResourceManager.GetString("LabelAdjustFineX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelAdjustFineY() As String
            Get
                Return ResourceManager.GetString("LabelAdjustFineY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelAdjustCoarseX() As String
            Get
                Return ResourceManager.GetString("LabelAdjustCoarseX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelAdjustCoarseY() As String
            Get
                Return ResourceManager.GetString("LabelAdjustCoarseY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelDetectM() As String
            Get
                Return ResourceManager.GetString("LabelDetectM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelDigitalOut() As String
            Get
                Return ResourceManager.GetString("LabelDigitalOut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelDigitalIn() As String
            Get
                Return ResourceManager.GetString("LabelDigitalIn", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
