Imports System.IO
Imports System
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports RalbeFen.Structures
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports RalbeFen.UcGLDrawingControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UcNewDataTree
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base class is always disposed, even if disposing the component
        ' container throws.
        Try
            ' Components are only released on an explicit Dispose, not from the finalizer, because
            ' other managed objects may already be finalized by then. The container stays Nothing
            ' when the designer added no components that need it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GKDrawingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SHPFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendToRecycleBinToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuYield As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsYieldReload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsYieldLoadInEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsYieldExportToSHP As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A FileSystemWatcher raises its events on a thread-pool thread unless its SynchronizingObject
    ''' is set. Handlers that touch the tree must run on the UI thread.
    ''' </summary>
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ConvertSHPToKMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' A VB Collection is 1-based, so its first item is at index 1, not 0.
    ''' </summary>
    Dim flds As Collection
    Dim SHPType As Integer
    Dim LineCol As Integer
    Dim FillCol As Integer
    Dim FillStyle As Integer
    Private license As License
    ''' <summary>
    ''' Selection changes reach the host only through this event. The panel holds no reference back
    ''' to the caller to notify it directly.
    ''' </summary>
    Public Event SelectedItemChanged As SelectedItemChangedEventHandler
    Private _TreeStartPath As String
    Private _SelItemPath As String
    Private SelItemLaySource As LayerSource
    Private SelShpType As DrawObjectType
    ''' <summary>
    ''' user32 is not there under Mono, so the one message the tree sends, WM_VSCROLL (&amp;H115),
    ''' is done here: a wParam of 1 scrolls the tree one line down and 0 one line up.
    ''' </summary>
    Private Shared Function SendMessage(ByVal hwnd As IntPtr, _
        ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Dim Tree As TreeView = TryCast(Control.FromHandle(hwnd), TreeView)
        If wMsg <> &H115 OrElse Tree Is Nothing OrElse Tree.TopNode Is Nothing Then Return 0
        Dim NewTop As TreeNode = If(wParam = 1, Tree.TopNode.NextVisibleNode, Tree.TopNode.PrevVisibleNode)
        If NewTop IsNot Nothing Then Tree.TopNode = NewTop
        Return 0
    End Function

    ''' <summary>
    ''' A node whose only child carries this text has not been filled from disk yet.
    ''' </summary>
    Private Const DUMMY As String = "DUMMY"     'this is the value of a dummy node that is inserted into unopened treenodes that contain sub-directories
    Private Clearing As Boolean
    Private Loading As Boolean

    ''' <summary>
    ''' In VB, RaiseEvent with no subscribers does nothing. A host form must handle this event and
    ''' the next one, or the grid-creation requests have no effect.
    ''' </summary>
    Public Event CreateGridFromPolygons As CreateGridFromPolygonsEventHandler
    Public Event CreateGridFromPoints As CreateGridFromPointsEventHandler

End Class
