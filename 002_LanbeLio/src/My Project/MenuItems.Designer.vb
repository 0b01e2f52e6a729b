Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class MenuItems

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LanbeLio.MenuItems", GetType(MenuItems).Assembly)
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

        Friend Shared ReadOnly Property MenuItem_Automatique() As String
            Get
                Return ResourceManager.GetString("MenuItem_Automatique", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MenuItem_ManuCalib() As String
            Get
                Return ResourceManager.GetString("MenuItem_ManuCalib", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MenuItem_Manuel() As String
            Get
                Return ResourceManager.GetString("MenuItem_Manuel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MenuItem_ReInitTete() As String
            Get
                Return ResourceManager.GetString("MenuItem_ReInitTete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MenuItem_SmartCalib() As String
            Get
                Return ResourceManager.GetString("MenuItem_SmartCalib", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MenuItem_System() As String
            Get
                Return ResourceManager.GetString("MenuItem_System", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
