' Stand-in for Direct3D Mobile (Microsoft.WindowsMobile.DirectX and .Direct3D), the phone's
' renderer: the device is made without error and takes every call, but draws nothing.
Namespace Microsoft.WindowsMobile.DirectX

    Public Structure Vector3
        Public X As Single, Y As Single, Z As Single

        Public Sub New(ByVal LeX As Single, ByVal LeY As Single, ByVal LeZ As Single)
            X = LeX
            Y = LeY
            Z = LeZ
        End Sub
    End Structure

    Public Structure Matrix
        ''' <summary>
        ''' These three return a default Matrix whatever their arguments, whereas the real ones
        ''' compute the rotation, view and projection from them.
        ''' </summary>
        Public Shared Function RotationY(ByVal Angle As Single) As Matrix
            Return New Matrix
        End Function

        Public Shared Function LookAtLH(ByVal Oeil As Vector3, ByVal Cible As Vector3, ByVal Haut As Vector3) As Matrix
            Return New Matrix
        End Function

        Public Shared Function PerspectiveFovLH(ByVal Champ As Single, ByVal Rapport As Single, ByVal Proche As Single, ByVal Loin As Single) As Matrix
            Return New Matrix
        End Function
    End Structure

End Namespace

Namespace Microsoft.WindowsMobile.DirectX.Direct3D

    Public Enum DeviceType
        [Default]
    End Enum
    Public Enum CreateFlags
        MultiThreaded
    End Enum
    Public Enum SwapEffect
        Discard
    End Enum
    Public Enum DepthFormat
        Inconnu
    End Enum
    Public Enum Format
        Inconnu
    End Enum
    Public Enum Pool
        VideoMemory
        SystemMemory
    End Enum
    Public Enum Usage
        None
    End Enum
    Public Enum Filter
        None
        Linear
    End Enum
    Public Enum Cull
        None
    End Enum
    Public Enum TextureOperation
        Disable
        Modulate
    End Enum
    Public Enum TextureArgument
        Diffuse
        TextureColor
    End Enum
    Public Enum PrimitiveType
        TriangleStrip
    End Enum
    <Flags()> Public Enum ClearFlags
        Target = 1
        ZBuffer = 2
    End Enum
    Public Enum LockFlags
        None
    End Enum
    Public Enum VertexFormats
        Inconnu
    End Enum

    Public Structure SurfaceCaps
        Public SupportsVidVertexBuffer As Boolean
    End Structure

    Public Structure Caps
        Public SurfaceCaps As SurfaceCaps
    End Structure

    Public Class PresentParameters
        Public Windowed As Boolean
        Public SwapEffect As SwapEffect
        Public EnableAutoDepthStencil As Boolean
        Public AutoDepthStencilFormat As DepthFormat
    End Class

    Public Class RenderStateManager
        Public CullMode As Cull
        Public Lighting As Boolean
        Public ZBufferEnable As Boolean
        Public TexturePerspective As Boolean
    End Class

    Public Class Transforms
        Public World As Matrix
        Public View As Matrix
        Public Projection As Matrix
    End Class

    Public Class TextureStage
        Public ColorOperation As TextureOperation
        Public ColorArgument1 As TextureArgument
        Public ColorArgument2 As TextureArgument
        Public AlphaOperation As TextureOperation
    End Class

    Public Class Device
        Public Event DeviceReset As EventHandler

        ''' <summary>
        ''' SupportsVidVertexBuffer is always False here, whereas the real caps reflect the
        ''' hardware.
        ''' </summary>
        Public ReadOnly Property DeviceCaps() As New Caps
        Public ReadOnly Property RenderState() As New RenderStateManager
        Public ReadOnly Property Transform() As New Transforms
        Private Etage As New TextureStage

        ''' <summary>
        ''' The arguments are ignored and creation never fails, whereas the real constructor binds
        ''' to the window and throws when the device cannot be made.
        ''' </summary>
        Public Sub New(ByVal Adaptateur As Integer, ByVal LeType As DeviceType, ByVal Fenetre As Control, ByVal Options As CreateFlags, ByVal Parametres As PresentParameters)
        End Sub

        ''' <summary>
        ''' Every index shares one stage here, whereas the real device keeps a separate state for
        ''' each stage.
        ''' </summary>
        Public ReadOnly Property TextureState(ByVal Index As Integer) As TextureStage
            Get
                Return Etage
            End Get
        End Property

        Public Sub Clear(ByVal Quoi As ClearFlags, ByVal Couleur As Color, ByVal Profondeur As Single, ByVal Stencil As Integer)
        End Sub
        Public Sub BeginScene()
        End Sub
        Public Sub EndScene()
        End Sub
        Public Sub Present()
        End Sub
        Public Sub SetTexture(ByVal Etape As Integer, ByVal LaTexture As Texture)
        End Sub
        Public Sub SetStreamSource(ByVal Flux As Integer, ByVal Tampon As VertexBuffer, ByVal Decalage As Integer)
        End Sub
        Public Sub DrawPrimitives(ByVal LeType As PrimitiveType, ByVal Debut As Integer, ByVal Nombre As Integer)
        End Sub
    End Class

    Public Class Texture
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TextureLoader
        ''' <summary>
        ''' The file is never read, so a missing file still gives a texture, whereas the real loader
        ''' throws.
        ''' </summary>
        Public Shared Function FromFile(ByVal LeDevice As Device, ByVal Fichier As String, ByVal Largeur As Integer, ByVal Hauteur As Integer, ByVal Niveaux As Integer, ByVal LUsage As Usage, ByVal LeFormat As Format, ByVal LePool As Pool, ByVal FiltreImage As Filter, ByVal FiltreMip As Filter, ByVal CleCouleur As Integer) As Texture
            Return New Texture
        End Function
    End Class

    Public Class CustomVertex
        Public Structure PositionNormalTextured
            ''' <summary>
            ''' This is VertexFormats.Inconnu here, whereas the real Format combines the position,
            ''' normal and one-texture flags.
            ''' </summary>
            Public Const Format As VertexFormats = VertexFormats.Inconnu
            Public X As Single, Y As Single, Z As Single
            Public Nx As Single, Ny As Single, Nz As Single
            Public Tu As Single, Tv As Single
        End Structure
    End Class

    ''' <summary>
    ''' Lock gives an array of the vertex type as long as the buffer.
    ''' </summary>
    Public Class VertexBuffer
        Implements IDisposable

        Private Sommets As Array

        Public Sub New(ByVal TypeSommet As Type, ByVal Nombre As Integer, ByVal LeDevice As Device, ByVal LUsage As Usage, ByVal LeFormat As VertexFormats, ByVal LePool As Pool)
            Sommets = Array.CreateInstance(TypeSommet, Nombre)
        End Sub

        Public Function Lock(ByVal Decalage As Integer, ByVal Options As LockFlags) As Array
            Return Sommets
        End Function

        Public Sub Unlock()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
