Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resource1

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("acdbConnect.acdbConnect.Resource1", GetType(Resource1).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  The managed command list: WizardData/OemCmdArray/OemCmd entries with Name and Status.
        '''</summary>
        Friend ReadOnly Property fxcad_xml() As String
            Get
                Return ResourceManager.GetString("fxcad_xml")
            End Get
        End Property
    End Module
End Namespace
