Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' Class for implementing a cerrtain bits of Win32 Functionality
''' related to windows management.
''' </summary>
Public Class clsApiWindow

  ''' <summary>
  ''' Searches for  a window of a given class
  ''' and title and returns its hWnd handle.
  ''' </summary>
  ''' <param name="wndclass">Name of the window class.</param>
  ''' <param name="title">Title of the window.</param>
  ''' <returns></returns>
  Public Shared Function SearchForWindow(ByVal wndclass As String, ByVal title As String) As IntPtr
    ' 初始化查找数据結構
    Dim sd As New SearchData()
    sd.Wndclass = wndclass
    sd.Title = title

    ' 枚举所有窗口并检查
    Call EnumWindows(New EnumWindowsProc(AddressOf EnumProc), sd)

    ' 返回结果
    Return sd.hWnd
  End Function

  ''' <summary>
  ''' Searches for  a window
  ''' and title and returns TRUE if it exists.
  ''' </summary>
  ''' <param name="p_Title">Title of the window.</param>
  ''' <returns>Returns TRUE if the window is active</returns>
  ''' <remarks></remarks>
  Public Shared Function WindowFind(ByVal p_Title As String) As Boolean
    ' 初始化查找数据結構
    Dim sd As New SearchData()
    sd.Title = p_Title
    sd.Found = False

    ' 枚举所有窗口并检查
    Call EnumWindows(New EnumWindowsProc(AddressOf EnumProcFind), sd)

    ' 返回 result
    Return sd.Found
  End Function

  ''' <summary>
  ''' Searches for a window and title and returns it's process ID
  ''' </summary>
  ''' <param name="p_Title">Title of the window</param>
  ''' <returns>Process ID of the window. Returns 0 if the window isn't found</returns>
  ''' <remarks></remarks>
  Public Shared Function WindowHandle(ByVal p_Title As String) As Integer
    ' 初始化查找数据結構
    Dim sd As New SearchData()
    sd.Title = p_Title
    sd.Found = False
    ' Stays 0 when no title matches, which is the documented not-found result.
    sd.ProcessId = 0

    ' 枚举所有窗口并检查
    Call EnumWindows(New EnumWindowsProc(AddressOf EnumProcFind), sd)

    ' 返回窗口的PIDS
    Return sd.ProcessId
  End Function

  ''' <summary>
  ''' Checks whether the title of the window starts with the searched title
  ''' and if so stores its handle and process ID.
  ''' </summary>
  ''' <param name="p_HWnd">Handle to window.</param>
  ''' <param name="p_Data">Object with the title and the results of the search.</param>
  ''' <returns>True to continue, False to stop.</returns>
  Public Shared Function EnumProcFind(ByVal p_HWnd As IntPtr, ByRef p_Data As SearchData) As Boolean
    ' If window title matches search pattern, continue
    Dim objWndTitle As New StringBuilder(1024)
    ' Titles longer than the buffer are cut off, so a search title must fit within it to ever
    ' match.
    GetWindowText(p_HWnd, objWndTitle, objWndTitle.Capacity)
    ' Prefix match with the culture-sensitive, case-sensitive StartsWith. An empty title matches
    ' the first window enumerated, and a Nothing title throws.
    If objWndTitle.ToString.StartsWith(p_Data.Title) Then
      p_Data.hWnd = p_HWnd
      p_Data.Found = True

      GetWindowThreadProcessId(p_HWnd, p_Data.ProcessId)
      ' Returning False stops EnumWindows, so only the first matching window in enumeration order
      ' is reported.
      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' 对每个顶层窗口执行基本搜索
  ''' </summary>
  ''' <param name="hWnd">Handle to window.<seealso cref="IntPtr"/></param>
  ''' <param name="data">Object with class and title names and handle to the search window.
  ''' <seealso cref="SearchData"/>
  ''' </param>
  ''' <returns>True to continue: na nalezeno. False to stop: nalezeno.<seealso cref="System.Boolean"/></returns>
  Public Shared Function EnumProc(ByVal hWnd As IntPtr, ByRef data As SearchData) As Boolean
    ' 检查类名称
    Dim clsname As New StringBuilder(1024)
    ' The class name is also matched by prefix, and Wndclass must not be Nothing.
    GetClassName(hWnd, clsname, clsname.Capacity)

    ' 如果匹配，检查标题
    If clsname.ToString().StartsWith(data.Wndclass) Then
      Dim wndtitle As New StringBuilder(1024)
      GetWindowText(hWnd, wndtitle, wndtitle.Capacity)

      ' The title is read only for windows whose class already matched, so both prefixes must
      ' match.
      If wndtitle.ToString().StartsWith(data.Title) Then
        data.hWnd = hWnd
        ' If nothing matches, hWnd keeps its default IntPtr.Zero.
        Return False
      End If
    End If
    Return True
  End Function

#Region " Search Data Class "

  ''' <summary>
  ''' Class containing information about the window to find.
  ''' </summary>
  Public Class SearchData
    ' Criteria for the search.
    Public Wndclass As String
    Public Title As String

    ' Result of the search.
    Public hWnd As IntPtr
    Public ProcessId As IntPtr
    Public Found As Boolean
  End Class


  ''' <summary>
  ''' EnumWindows calls this synchronously, so the delegate created inline only has to live for that
  ''' call.
  ''' </summary>
  Private Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByRef data As SearchData) As Boolean


  <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
  Private Shared Function GetClassName(ByVal hWnd As IntPtr, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer
  End Function

  <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
  Private Shared Function GetWindowText(ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
  End Function

  <DllImport("user32.dll", SetLastError:=True)> _
  Private Shared Function GetWindowThreadProcessId(ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
  End Function


  <DllImport("user32.dll")> _
  Private Shared Function EnumWindows(ByVal lpEnumFunc As EnumWindowsProc, ByRef data As SearchData) As Boolean
  End Function

#End Region
End Class
