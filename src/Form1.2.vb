Imports System.IO
Imports System.Threading


Partial Public Class Form1
  Inherits System.Windows.Forms.Form


  ''' <summary>
  ''' Returns True only when kernel32 exports IsWow64Process and that call reports the process runs
  ''' under WOW64; in every other case it stays False.
  ''' </summary>
  Function Is64bit() As Boolean
    Dim lProc As Long
    Dim bWow64 As Boolean = False
    lProc = GetProcAddress(GetModuleHandle("kernel32"), "IsWow64Process")
    If lProc > 0 Then
      On Error Resume Next
      Call IsWow64Process(GetCurrentProcess(), bWow64)
    End If
    Return bWow64
  End Function


  Function GetFileVersion(ByVal FullPath As String, ByRef FileDescription As String) As String
    Dim Info As FileVersionInfo = FileVersionInfo.GetVersionInfo(FullPath)
    FileDescription = Info.FileDescription
    Dim s As String = Info.FileVersion & ".0.0.0"
    Dim Vers() As String = s.Split(New Char() {"."c})
    Return Vers(0) & "." & Val(Vers(1)) & "." & Val(Vers(2)) & "." & Val(Vers(3))
  End Function


  Private Function ProcIDFromWnd(ByVal hwnd As Integer) As Integer
    Dim pid As Integer
    'Get PID for this HWnd
    GetWindowThreadProcessId(hwnd, pid)
    'Return PID
    Return (pid)
  End Function

  Public Function GetWinHandle(ByVal hInstance As Integer) As Integer
    Dim hCurrWnd As Long
    'Iterate through windows
    hCurrWnd = FindWindow(Nothing, Nothing)
    ' Walks windows in Z-order using GetWindow with command 2 (next window). It returns the first
    ' parentless window whose process ID equals hInstance, or 0 if none matches.
    Do While Not hCurrWnd = 0
      'Check for parent
      'No parent means it's a topmost window
      If GetParent(hCurrWnd) = 0 Then
        'If window has the same PID as we want, then it surely belongs to our application
        If hInstance = ProcIDFromWnd(hCurrWnd) Then
          GetWinHandle = hCurrWnd
          Exit Do
        End If
      End If
      'Get next window
      hCurrWnd = GetWindow(hCurrWnd, 2)
    Loop
  End Function


  Private Sub DownLoadFiles()
    DownOk = False
    ' DownOk reports the result of the last download to callers, and it is cleared before the
    ' download starts.
    DownOk = mDownloadFile(Url, LocFile)
  End Sub


  Private Sub DownLoadFilesDll()
    DownOk = False
    ' DLNet takes precedence over InstallPack. When neither flag is set, the fixed CutMedia.dll is
    ' fetched.
    If DLNet Then
      DownOk = mDownloadFile("https://onlinedown.rbread04.cn/huajunsafe/dotNetFx40_Full_setup.exe", Login.AppPath & "\MsNet4.0.exe")
    ElseIf InstallPack Then
      DownOk = mDownloadFile("https://www.downloads.example/downs/" & ServDllUrl, Login.AppPath & "\" & LocDllFile)
    Else
      DownOk = mDownloadFile("https://www.downloads.example/downs/CutMedia.dll", Login.AppPath & "\CutMedia.dll")
    End If
  End Sub


  Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    Dim Xn As Integer

    ' Picks one of four confirmations based on whether a run is in progress and whether OneVer is
    ' nonzero. A nonzero OneVer adds a warning that the one-time edition lapses on close.
    If InRun Then
      If OneVer <> 0 Then
        Xn = MsgBox("程序正在运行中，您的一次版还没有使用完毕，如果关闭程序则自动失效，确定仍然要关闭程序？", vbCritical + vbOKCancel, "消息")
      Else
        Xn = MsgBox("程序正在运行中，确定仍然要关闭程序？", vbCritical + vbOKCancel, "消息")
      End If
    Else
      If OneVer <> 0 Then
        Xn = MsgBox("您的一次版还没有使用，如果关闭程序则自动失效，确定仍然要关闭程序？", vbCritical + vbOKCancel, "消息")
      Else
        Xn = MsgBox("关闭程序？", vbCritical + vbOKCancel, "消息")
      End If
    End If

    ' Only OK lets the form close. The TmpPath deletion is best-effort, and its errors are
    ' ignored.
    If Xn = vbOK Then
      ExitMe = True
      On Error Resume Next
      Directory.Delete(TmpPath)
    Else
      e.Cancel = True
    End If

    ' Logout runs only after a confirmed close. The loop pumps messages until the page finishes
    ' loading, then records success in the settings.
    If Login.HasLogin And Not e.Cancel Then
      WB.Navigate(Login.LoginOutUrl)
      Do
        Application.DoEvents()
      Loop Until Not WB.IsBusy And WB.ReadyState = WebBrowserReadyState.Complete
      If WB.Document.Body.InnerText.Contains("Log Out OK!") Then
        SaveSetting(Login.AppTitle, "Default", "LogOutSuc", 1)
      End If
    End If

  End Sub


  Private Function mDownloadFile(ByVal url As String, ByVal LocalFilename As String) As Boolean
    Dim lngRetVal As Integer
    ' The cache entry is cleared before and after the download, so a fresh copy is fetched and
    ' none stays cached. A return value of 0 (S_OK) means success.
    DeleteUrlCacheEntry(url)
    On Error Resume Next
    lngRetVal = URLDownloadToFile(0, url, LocalFilename, 0, 0)
    If lngRetVal = 0 Then
      mDownloadFile = True
    Else
      mDownloadFile = False
    End If
    DeleteUrlCacheEntry(url)
  End Function

End Class
