' Turns a GDI+ image into a Direct3D Mobile texture by saving it as a JPEG to the file named by
' LeFicherTempo. The texture is then loaded back from that file at the image's own size with one
' mip level. Both functions write and read that one file, so calls must not run at the same time.
' The stream version builds and disposes its own bitmap and passes a usage value of 8, while the
' image version passes no usage flags.
Imports Microsoft.WindowsMobile
Imports Microsoft.WindowsMobile.Forms
Imports System.Reflection
Imports System.IO
Imports Microsoft.WindowsMobile.DirectX.Direct3D


Module ModTextureLoader2

'********************************************************************************************
' Chargement de la texture
'********************************************************************************************

    Private AppPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase)

    Function TextureLoaderFromStream(ByVal Device As Microsoft.WindowsMobile.DirectX.Direct3D.Device, ByVal LeStream As IO.Stream) As Microsoft.WindowsMobile.DirectX.Direct3D.Texture
        Dim ImImage As Image = New Bitmap(LeStream)
        Try
            ' If saving fails, the exception is dropped and FromFile reads whatever the file
            ' already holds.
            ImImage.Save(LeFicherTempo, Imaging.ImageFormat.Jpeg)
        Catch ex As Exception

        End Try
        Dim Level As Integer = 1
        Dim fmt As Microsoft.WindowsMobile.DirectX.Direct3D.Format = 6
        Dim Pool As Microsoft.WindowsMobile.DirectX.Direct3D.Pool
        Dim caps As Microsoft.WindowsMobile.DirectX.Direct3D.Caps = Device.DeviceCaps
        ' Video memory is chosen when the device reports support for vertex buffers in video
        ' memory, and system memory otherwise.
        If caps.SurfaceCaps.SupportsVidVertexBuffer Then
            Pool = Microsoft.WindowsMobile.DirectX.Direct3D.Pool.VideoMemory
        Else
            Pool = Microsoft.WindowsMobile.DirectX.Direct3D.Pool.SystemMemory
        End If

        Dim colorKey As System.Drawing.Color
        Dim Texture As Microsoft.WindowsMobile.DirectX.Direct3D.Texture = _
        TextureLoader.FromFile(Device, LeFicherTempo, ImImage.Width, ImImage.Height, Level, _
             CType(8, Usage), fmt, Pool, Filter.Linear, _
             Filter.None, colorKey.ToArgb)
        ' The texture was loaded from the file, so the bitmap built from the stream is no longer
        ' needed here.
        ImImage.Dispose()
        Return Texture
    End Function

    Function TextureLoaderFromImage(ByVal Device As Microsoft.WindowsMobile.DirectX.Direct3D.Device, ByVal ImImage As Image) As Microsoft.WindowsMobile.DirectX.Direct3D.Texture
        Try
            ImImage.Save(LeFicherTempo, Imaging.ImageFormat.Jpeg)
        Catch ex As Exception

        End Try
        Dim Level As Integer = 1
        Dim fmt As Microsoft.WindowsMobile.DirectX.Direct3D.Format = 6
        Dim Pool As Microsoft.WindowsMobile.DirectX.Direct3D.Pool
        Dim caps As Microsoft.WindowsMobile.DirectX.Direct3D.Caps = Device.DeviceCaps
        If caps.SurfaceCaps.SupportsVidVertexBuffer Then
            Pool = Microsoft.WindowsMobile.DirectX.Direct3D.Pool.VideoMemory
        Else
            Pool = Microsoft.WindowsMobile.DirectX.Direct3D.Pool.SystemMemory
        End If
        Dim colorKey As System.Drawing.Color
        Dim Texture As Microsoft.WindowsMobile.DirectX.Direct3D.Texture = _
            TextureLoader.FromFile(Device, LeFicherTempo, ImImage.Width, ImImage.Height, Level, _
                 Usage.None, fmt, Pool, Filter.Linear, _
                 Filter.None, colorKey.ToArgb)
        ' ImImage is not disposed here, so the caller keeps ownership of it.
        Return Texture
    End Function

End Module
