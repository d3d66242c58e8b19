Public Module CESTY

  ''' <summary>
  ''' 其他路径
  ''' </summary>
  ''' <remarks></remarks>
  Private lcExtraPath As String = ""

  ''' <summary>
  ''' 额外路径
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property ExtraPath() As String
    Get
      Return lcExtraPath
    End Get
    Set(ByVal value As String)
      ' Read on every access, so set it before reading CommonData.
      lcExtraPath = value
    End Set
  End Property

  ''' <summary>
  ''' 临时路径
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property Temp() As String
    Get
      ' The folder is created on every read if missing. GetTempPath already ends with a backslash,
      ' so no separator is added.
      Return lsAddBs(lsCheckPath(IO.Path.GetTempPath & Application.CompanyName))
    End Get
  End Property

  ''' <summary>
  ''' 应用程序的根目录。
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property AppPath() As String
    Get
      Return lsAddBs(IO.Path.GetDirectoryName(Application.ExecutablePath))
    End Get
  End Property

  ''' <summary>
  ''' 通用数据路径
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property CommonData() As String
    Get
      Return lsAddBs(lsCheckPath(Application.CommonAppDataPath.Replace("\" & Application.ProductVersion, "") + IIf(lcExtraPath <> "", "\" & lcExtraPath, "")))
    End Get
  End Property

  ''' <summary>
  ''' 本地数据路径
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property LocalData() As String
    Get
      ' Unlike CommonData, this version-less folder is not created here.
      Return lsAddBs(Application.LocalUserAppDataPath.Replace("\" & Application.ProductVersion, ""))
    End Get
  End Property

  ''' <summary>
  ''' 查看路径，如果不存在就创建文件夹
  ''' </summary>
  ''' <param name="pcCesta"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function lsCheckPath(ByVal pcCesta As String) As String
    If Not IO.Directory.Exists(pcCesta) Then IO.Directory.CreateDirectory(pcCesta)
    Return pcCesta
  End Function

  ''' <summary>
  ''' 在路径末尾添加反斜杠
  ''' </summary>
  ''' <param name="pcCesta"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function lsAddBs(ByVal pcCesta As String) As String
    ' Adds a backslash only when one is missing, so repeated calls add no more.
    If Not pcCesta.EndsWith("\") Then pcCesta = pcCesta & "\"
    Return pcCesta
  End Function

End Module
