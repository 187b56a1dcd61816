Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ChangeFXCADLic.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property background_22() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("background_22"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property background_23() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("background_23"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property background_24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("background_24"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
