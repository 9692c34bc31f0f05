' Declares the browser user control's child controls, events and private state, together with a
' shell32 interop declaration for querying file information and fixed registry value names.
' Dispose releases the designer-owned component container before handing off to the base control.
Imports System.Runtime.InteropServices
Imports System.Management


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Browser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base control still releases its handle even if
        ' disposing the component container throws.
        Try
            ' Components are disposed only on an explicit Dispose call, where disposing is True;
            ' the finalizer path must not touch other managed objects.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents EclipseTabCtrl As VSControls.UxTabControl
    Friend WithEvents QuickViewSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents TrialNameColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents SearchResultsRB As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentFolderRB As System.Windows.Forms.RadioButton
    Friend WithEvents FilterTB As System.Windows.Forms.TextBox
    Friend WithEvents FileSystemImages As System.Windows.Forms.ImageList
    Friend WithEvents ClearMarksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MISaveVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MIRestoreC3D As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TipLabel As System.Windows.Forms.Label
    Friend WithEvents MyProgress As System.Windows.Forms.ProgressBar

    ''' <summary>
    ''' SHGFI_ICON asks SHGetFileInfo to fill hIcon; OR it with SHGFI_SMALLICON (1) for the small
    ''' icon, while SHGFI_LARGEICON is 0 and adds no bits, so the large icon is the default.
    ''' </summary>
    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_SMALLICON As Integer = &H1 'use this flag for small icons
    Private Const SHGFI_LARGEICON As Integer = &H0 'same for large icons

    ''' <summary>
    ''' Sequential layout and the Auto character set make this match the native structure; both
    ''' strings are marshaled inline as fixed-size character buffers rather than pointers.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Auto selects the ANSI or Unicode export to agree with the structure's character set; psfi is
    ''' ByRef so the shell writes into the caller's structure, and cbFileInfo must carry that
    ''' structure's marshaled byte size.
    ''' </summary>
    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal _
    dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As _
    Integer, ByVal uFlags As Integer) As IntPtr

#Region "Registry Key Constants"
    'the main base key for the program
    Private Const REG_KEY As String = "HKEY_CURRENT_USER\Software\dornevo\proEclipse"
    ''' <summary>
    ''' These are value names under REG_KEY, not the stored values; each constant's text equals its
    ''' own name.
    ''' </summary>
    Private Const LastC3DFile As String = "LastC3DFile"
    Private Const LastInputScheme As String = "LastInputScheme"
    Private Const LastVarScheme As String = "LastVarScheme"
    Private Const LastEventScheme As String = "LastEventScheme"
    Private Const LastParamScheme As String = "LastParamScheme"
    Private Const LastExcelSheet As String = "LastExcelSheet"
    Private Const TreeViewVisible As String = "TreeViewVisible"
    Private Const SplitterDistance As String = "SplitterDistance"

#End Region

    Private Const ProEMGExtension As String = ".PPX"

    Private MySearchDialog As SearchDialog

    Public Event DatabaseChanging As DatabaseChangingEventHandler
    Public Event DatabaseChanged As DatabaseChangedEventHandler
    Public Event CreatingNode As CreatingNodeEventHandler
    Public Event EditNode As EditNodeEventHandler
    Public Event NodeCreated As NodeCreatedEventHandler
    Public Event EditData As EditDataEventHandler
    Public Event EditFile As EditFileEventHandler
    Public Event NewSelectedNode As NewSelectedNodeEventHandler
    Public Event NewActiveNode As NewActiveNodeEventHandler
    Public Event UnhandledKeyPress As UnhandledKeyPressEventHandler

    Private SelectEclipseMenu As ContextMenuStrip
    ''' <summary>
    ''' A ManagementEventWatcher from System.Management delivers WMI events through its EventArrived
    ''' event, which is raised off the UI thread.
    ''' </summary>
    Private RegistryWatcher As ManagementEventWatcher

    Private MyLayoutWnd As Object

End Class
