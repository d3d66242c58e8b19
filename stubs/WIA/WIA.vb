' Stand-in for the Windows scanner interface (WIA), which is a device API with no COM here. It holds
' only what frmChangePageParams.GetImageFromScanner calls. The "scanner" is the image file named by
' the environment variable FENRAVIK_SCANNER_IMAGE: with none set, ShowSelectDevice answers as a
' machine with no scanner does; with a file that cannot be read, ShowAcquireImage fails.
Imports System.Drawing
Imports System.IO

Namespace WIA

    Public Enum WiaDeviceType
        ScannerDeviceType = 1
    End Enum

    Public Enum WiaImageIntent
        ColorIntent = 1
    End Enum

    Public Enum WiaImageBias
        MaximizeQuality = 131072
    End Enum

    Public Class Device
        Public ReadOnly Property ImagePath As String

        Public Sub New(ByVal p_ImagePath As String)
            ImagePath = p_ImagePath
        End Sub
    End Class

    Public Class ImageFile
        Private ReadOnly g_Image As Bitmap

        Public Sub New(ByVal p_Image As Bitmap)
            g_Image = p_Image
        End Sub

        ''' <summary>
        ''' Writes the scan as BMP, the format GetImageFromScanner asks for, through .NET file
        ''' access, so a path written with "\" works under Mono.
        ''' </summary>
        Public Sub SaveFile(ByVal Filename As String)
            Using l_Stream As New MemoryStream
                g_Image.Save(l_Stream, Imaging.ImageFormat.Bmp)
                File.WriteAllBytes(Filename, l_Stream.ToArray)
            End Using
        End Sub
    End Class

    Public Class CommonDialog

        Public Function ShowSelectDevice(Optional ByVal DeviceType As WiaDeviceType = WiaDeviceType.ScannerDeviceType) As Device
            Dim l_Path As String = Environment.GetEnvironmentVariable("FENRAVIK_SCANNER_IMAGE")
            If String.IsNullOrEmpty(l_Path) Then Throw New InvalidOperationException("No WIA device of the selected type is available.")
            Return New Device(l_Path)
        End Function

        Public Function ShowAcquireImage(Optional ByVal DeviceType As WiaDeviceType = WiaDeviceType.ScannerDeviceType,
                                         Optional ByVal Intent As WiaImageIntent = WiaImageIntent.ColorIntent,
                                         Optional ByVal Bias As WiaImageBias = WiaImageBias.MaximizeQuality,
                                         Optional ByVal FormatID As String = "{B96B3CAB-0728-11D3-9D7B-0000F81EF32E}") As ImageFile
            Return New ImageFile(New Bitmap(New MemoryStream(File.ReadAllBytes(ShowSelectDevice(DeviceType).ImagePath))))
        End Function
    End Class

End Namespace
