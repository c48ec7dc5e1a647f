' Declares the main window's controls, a set of private state fields and Win32 entry points, and
' supplies the form's construction and disposal. Construction runs InitializeComponent before
' anything else. Every WithEvents control field stays Nothing until it is assigned, and any
' Handles clauses attach only at that point. The native declarations cover moving files, finding
' and placing windows, showing and hiding the cursor, and checking whether the process runs under
' WOW64, declared beside a Boolean field named OsIs64Bit.
Imports System, System.Threading, System.Net, System.IO, System.ComponentModel, System.Text, System.Collections, System.DateTime, System.Globalization
Imports System.Drawing, System.Runtime.InteropServices, Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Windows.Forms.MessageBox
Imports System.Text.Encoding
Imports Bytescout.PDFExtractor
Imports System.Threading.Thread
Imports System.Security.AccessControl

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally guarantees MyBase.Dispose runs even if disposing the component container
        ' throws. The container is disposed only on the explicit path (disposing True), not from a
        ' finalizer, where managed objects may already be gone.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OptPics As System.Windows.Forms.RadioButton
    Friend WithEvents ChMerge As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OptMerge As System.Windows.Forms.RadioButton
    Friend WithEvents SSTab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Stb As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Prg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CmdReg As System.Windows.Forms.Button
    Friend WithEvents CmdPlay As System.Windows.Forms.Button
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ChDel As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CmbType As System.Windows.Forms.ComboBox
    Friend WithEvents CmdDel As System.Windows.Forms.Button
    Friend WithEvents ChMute As System.Windows.Forms.CheckBox
    Friend WithEvents CmbMute As System.Windows.Forms.ComboBox
    Friend WithEvents ChManmal As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CmbPdf As System.Windows.Forms.ComboBox
    Friend WithEvents ChToMp3 As System.Windows.Forms.CheckBox
    Friend WithEvents ChOrder As System.Windows.Forms.CheckBox
    Friend WithEvents ChFilter As System.Windows.Forms.CheckBox
    Friend WithEvents WB As System.Windows.Forms.WebBrowser
    Friend WithEvents LUpdate As System.Windows.Forms.Label
    Friend WithEvents TV As System.Windows.Forms.TextBox
    Friend WithEvents LHome As System.Windows.Forms.Label
    Friend WithEvents ChErr As System.Windows.Forms.CheckBox
    Friend WithEvents CmbName As System.Windows.Forms.ComboBox
    Friend WithEvents ChInsitu As System.Windows.Forms.CheckBox
    Friend WithEvents ChMergeAll As System.Windows.Forms.CheckBox
    Friend WithEvents ChFilterQR As System.Windows.Forms.CheckBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer

''' <summary>
''' The trailing space lets this fragment be joined straight onto the next argument text without
''' adding a separator.
''' </summary>
Private Safe0 As String = "-safe 0 "




	''' <summary>
	''' Alias MoveFileA binds the ANSI export, so both paths are marshalled through the system code
	''' page. The native function returns nonzero on success and zero on failure.
	''' </summary>
	Declare Function MoveFile Lib "kernel32" Alias "MoveFileA" _
		(ByVal lpExistingFileName As String, ByVal lpNewFileName As String) As Long
'******************************************************************
	
Private ServDllUrl As String
Private LocDllFile As String
Private ServByteDllUrl As String
Private LocByteDllFile As String
Private ByteVersion As String
Private ByteSize As Long
Private InstallPack As Boolean
Private InSitu As Boolean
Private DLNet As Boolean
Private PPlay As Process
Private DllDateTime As DateTime
Private DllSize As Long
Private ServVersion As String

Private Net35 As Boolean
Private Net40 As Boolean
Private Net461 As Boolean
Private NetGreatthan46 As Boolean

Private Url As String
Private LocFile As String
Private DrawMode As Integer = 0
Private MamI As Long
Private ManRun As Boolean
Private SaveDir As String
Private Who As Integer
Private MergName As String
Private TmpPath As String
Private MuteAudio As String
Private DownOk As Boolean
Private ServFilesize As Long
Private OneVer As Integer = 0
Private UsedCode As String = ""

Private InRun As Boolean
'-------------new
	Private SysTempPath As String
	Private PdfName As String
	Private PdfFile As String
	Private AdobeApp As Process


		Private AdobePath As String

	Private hWnd As Integer
	
	'-----------------------------------------
	Private Const GW_HWNDNEXT As Integer = 2
	Private ExitMe As Boolean
	Private WAV As Boolean 
	
Declare Function SetWindowPos Lib "user32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
''' <summary>
''' nCmdShow takes one of the CmdShow values. The return tells whether the window was visible before
''' the call, not whether the call succeeded.
''' </summary>
Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
''' <summary>
''' ShowWindow's nCmdShow: 0 hides the window, 5 shows it.
''' </summary>
Enum CmdShow
    PARENT_控件_不可见 = 0
    PARENT_控件_可见 = 5
End Enum
''' <summary>
''' ShowCursor raises a display counter by 1 for a nonzero bShow and lowers it by 1 for zero, then
''' returns the new count. The cursor is visible only while the count is 0 or more, so hide and show
''' calls must be balanced.
''' </summary>
Private Declare Function ShowCursor Lib "user32" (ByVal bShow As Integer) As Integer
Private Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
Private Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
''' <summary>
''' Passing Nothing for either argument makes it match any class or title. The result is 0 when no
''' top-level window matches.
''' </summary>
Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
''' <summary>
''' The process id comes back through lpdwprocessid. The return value is the id of the thread that
''' created the window.
''' </summary>
Private Declare Function GetWindowThreadProcessId Lib "user32" _
  (ByVal hwnd As Integer, _
  ByRef lpdwprocessid As Integer) As Integer
''' <summary>
''' The text is written into lpString, so the caller must pass a string already at least cch
''' characters long and cut it at the returned length.
''' </summary>
Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
''' <summary>
''' Together with GetModuleHandle, this lets a caller test whether a module exports a function
''' before calling it. It returns IntPtr.Zero when the export is absent.
''' </summary>
Private Declare Function GetProcAddress Lib "kernel32" (ByVal hModule As IntPtr, ByVal lpProcName As String) As IntPtr
Private Declare Function GetModuleHandle Lib "kernel32" Alias "GetModuleHandleA" (ByVal lpModuleName As String) As IntPtr
	Private Declare Function GetCurrentProcess Lib "kernel32" () As IntPtr
	''' <summary>
	''' bWow64Process is True only for a 32-bit process on 64-bit Windows. A 64-bit process gets
	''' False, so this result alone doesn't give the OS bitness.
	''' </summary>
	Private Declare Function IsWow64Process Lib "kernel32" (ByVal hProc As IntPtr, ByRef bWow64Process As Boolean) As Boolean
	Private OsIs64Bit As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
