Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up the project's icons.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Civil3D_IL_Tools_2019.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property LorriTo_Icon() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("LorriTo_Icon"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property TeamCAD_Icon() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("TeamCAD_Icon"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
