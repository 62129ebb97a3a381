' Stand-in for Managed DirectX's Microsoft.DirectX.Direct3D: only the members that frmMain.Slice()
' calls. There is no graphics device here; the device holds nothing and TextureLoader does its
' work on the CPU. Enum members keep Direct3D's numbers.

Public Enum SwapEffect
    Discard = 1
End Enum

Public Enum PresentInterval
    One = 1
End Enum

Public Enum DeviceType
    Hardware = 1
End Enum

<Flags()> Public Enum CreateFlags
    HardwareVertexProcessing = &H40
End Enum

<Flags()> Public Enum Usage
    None = 0
End Enum

Public Enum Pool
    Managed = 1
End Enum

Public Enum Filter
    None = 1
End Enum

''' <summary>
''' The DXT members are the FOURCC codes that a DDS header names.
''' </summary>
Public Enum Format
    R8G8B8 = 20
    A8R8G8B8 = 21
    Dxt1 = &H31545844
    Dxt2 = &H32545844
    Dxt3 = &H33545844
    Dxt4 = &H34545844
    Dxt5 = &H35545844
End Enum

Public Enum ImageFileFormat
    Bmp = 0
    Jpg = 1
    Dds = 4
End Enum

Public Class PresentParameters
    Public Windowed As Boolean
    Public SwapEffect As SwapEffect
    Public PresentationInterval As PresentInterval
End Class

''' <summary>
''' A plain stand-in for a graphics device: it holds nothing.
''' </summary>
Public Class Device
    Implements IDisposable

    Public Sub New(ByVal adapter As Integer, ByVal deviceType As DeviceType, ByVal renderWindowHandle As IntPtr, ByVal behaviorFlags As CreateFlags, ByVal ParamArray presentationParameters() As PresentParameters)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

''' <summary>
''' One mip level of pixels in Direct3D's layout: rows of B, G, R (and A) bytes, or DXT blocks.
''' </summary>
Public Class Texture
    Implements IDisposable

    Friend Width, Height As Integer
    Friend Format As Format
    Friend Data() As Byte

    Public Sub Dispose() Implements IDisposable.Dispose
        Data = Nothing
    End Sub
End Class
