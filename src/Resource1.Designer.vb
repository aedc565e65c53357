Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Class Resource1

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("CyleVex.Resource1", GetType(Resource1).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property alarm() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("alarm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property _Error() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Error", resourceCulture), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend Shared ReadOnly Property icon() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("icon", resourceCulture), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend Shared ReadOnly Property Warning() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Warning", resourceCulture), Global.System.Drawing.Icon)
            End Get
        End Property
    End Class
End Namespace
