' The partial Form1 class declares the window's controls, the form-level fields that its methods
' share, and three Win32 entry points. The constructor calls InitializeComponent, which must run
' before any control field is read, because the fields stay Nothing until then. Each control is
' declared WithEvents, so Handles clauses can bind event handlers to it. Dispose releases the
' component container before the base form cleans itself up.
Imports System.Drawing.Printing
Imports System.Diagnostics
Imports System.Net.Mail
Imports Microsoft.VisualBasic
Imports System.Threading
Imports Microsoft.Office
Imports System.Data.OleDb
Imports System.Management
Imports System.Runtime.InteropServices
Imports Aspose.Pdf

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The alias binds the ANSI entry point, so the Declare marshals every String argument in the
    ''' system code page, and characters outside that page are lost.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As IntPtr
    ''' <summary>
    ''' The function creates each missing directory along the path, but it treats only the text up
    ''' to the last backslash as directories, so a folder that must be created needs a trailing
    ''' backslash.
    ''' </summary>
    Private Declare Function MakeSureDirectoryPathExists Lib "imagehlp.dll " (ByVal DirPath As String) As Integer
    ''' <summary>
    ''' The call returns nonzero when the path exists, whether it names a file or a directory, and
    ''' it also goes through the ANSI entry point.
    ''' </summary>
    Private Declare Function PathFileExists Lib "shlwapi" Alias "PathFileExistsA" (ByVal pszPath As String) As Integer

    Dim MyInputReg As String
    ''' <summary>
    ''' This field starts as an empty string, while the other String fields start as Nothing, so
    ''' concatenation or comparison on it works before it is first assigned.
    ''' </summary>
    Dim CustomStr As String = ""
    Dim FsLoadMe As Boolean
    Dim AppCodes As String
    Dim IpAddr As String
    Dim MulApp As Boolean
    Dim VLD As Boolean
    Dim ShutMe As Boolean
    Const TryNum As Integer = 8

    ''' <summary>
    ''' Dim with bounds (0, 0) allocates a 1-by-1 array, so any index beyond (0, 0) needs a ReDim
    ''' first.
    ''' </summary>
    Dim SortArr(0, 0) As String

    Dim DelFiles As String
    Dim Abort As Boolean
    Dim Bobo(0, 0) As String
    Dim AppTitle As String

    Dim HasDoneC As Long
    Dim StDate As Date

    Dim Reg2 As Boolean

    ''' <summary>
    ''' In VB.NET both names get the type Long, because the As clause applies to every variable in
    ''' the list.
    ''' </summary>
    Dim Fi, Fir As Long

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even when disposing the components throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BCmdAbout As System.Windows.Forms.Button
    Friend WithEvents LIn As System.Windows.Forms.Label
    Friend WithEvents ChSub As System.Windows.Forms.CheckBox
    Friend WithEvents BCmdDo As System.Windows.Forms.Button
    Friend WithEvents BCmdIn As System.Windows.Forms.Button
    Friend WithEvents ChAllToOne As System.Windows.Forms.CheckBox
    Friend WithEvents BCmdOut As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LOut As System.Windows.Forms.Label
    Friend WithEvents LT As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler can update controls
    ''' directly without Invoke.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ChMode2 As System.Windows.Forms.CheckBox
    Friend WithEvents CmbMode As System.Windows.Forms.ComboBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents LFoldFiles As System.Windows.Forms.Label
    Friend WithEvents GrpMain As System.Windows.Forms.GroupBox
    Friend WithEvents LHelp As System.Windows.Forms.Label
    Friend WithEvents GrpSub0 As System.Windows.Forms.GroupBox
    Friend WithEvents CmbClass As System.Windows.Forms.ComboBox
    Friend WithEvents BAddFiles As System.Windows.Forms.Button
    Friend WithEvents BReg As System.Windows.Forms.Button
    Friend WithEvents BUpdate As System.Windows.Forms.Button
    Friend WithEvents TV As System.Windows.Forms.TextBox
    Friend WithEvents TCode As System.Windows.Forms.TextBox
    Friend WithEvents LHome As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LST As System.Windows.Forms.Label
    Friend WithEvents GrpSub1 As System.Windows.Forms.GroupBox
    Friend WithEvents CmbExcel As System.Windows.Forms.ComboBox
    Friend WithEvents LFold As System.Windows.Forms.Label
    Friend WithEvents TName As System.Windows.Forms.TextBox
    Friend WithEvents TFile As System.Windows.Forms.TextBox
    Friend WithEvents LFile As System.Windows.Forms.Label
    Friend WithEvents ChMul As System.Windows.Forms.CheckBox
    Friend WithEvents ChInSite As System.Windows.Forms.CheckBox
    Friend WithEvents LTotal As System.Windows.Forms.Label
    Friend WithEvents TTotal As System.Windows.Forms.TextBox
    Friend WithEvents LData As System.Windows.Forms.Label
    Friend WithEvents TData As System.Windows.Forms.TextBox
    Friend WithEvents LSheet As System.Windows.Forms.Label
    Friend WithEvents TSheet As System.Windows.Forms.TextBox
    Friend WithEvents ChReplace As System.Windows.Forms.CheckBox
    Friend WithEvents TReplace As System.Windows.Forms.TextBox
    Friend WithEvents ChFCXX As System.Windows.Forms.CheckBox
    Friend WithEvents TFCXX As System.Windows.Forms.TextBox

End Class
