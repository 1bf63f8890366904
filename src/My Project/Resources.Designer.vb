Option Strict On
Option Explicit On

Namespace My.Resources

    'The program's own resources (My Project/Resources.resx).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("RALLEREL.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        'The window icon every form sets (showTitleIcon).
        Friend ReadOnly Property GJ() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("GJ"), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
