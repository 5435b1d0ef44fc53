Option Strict On
Option Explicit On

Namespace My.Resources

    'The program's resources (My Project/Resources.resx), read through a ResourceManager.
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("FoamDesignGuide.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Foam_Background_final() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Foam_Background_final"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
