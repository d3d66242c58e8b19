''' <summary>
''' ImageMagick's Linux library (Magick.NET) carries its own copy of GLib and exports it. Loaded the
''' ordinary way into a Mono Windows Forms process, whose libgdiplus already uses the system's GLib,
''' the two copies clash and the process aborts. Loading it first with RTLD_DEEPBIND makes it bind to
''' its own copy; Magick.NET's calls then reuse the loaded library. Elsewhere there is nothing to do.
''' </summary>
Friend Module MagickNative
    Private Const RTLD_LAZY As Integer = 1
    Private Const RTLD_DEEPBIND As Integer = 8

    Private Declare Function dlopen Lib "libdl.so.2" (ByVal p_File As String, ByVal p_Flags As Integer) As IntPtr

    Friend Sub Load()
        If Environment.OSVersion.Platform <> PlatformID.Unix Then Return
        For Each l_File As String In IO.Directory.GetFiles(IO.Path.GetDirectoryName(GetType(MagickNative).Assembly.Location), "libMagick.Native-*.dll.so")
            dlopen(l_File, RTLD_LAZY Or RTLD_DEEPBIND)
        Next
    End Sub
End Module
