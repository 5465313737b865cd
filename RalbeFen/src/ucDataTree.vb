Imports OSGeo.OGR
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RGBTifWithRedBandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NRGTifToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NRGTifWithNDVIRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NRGTifWithGreenNDVIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NRGTifWithNIRBandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadBoundarytoAgriImaGISToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuGrowerDoc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuIFarmDoc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuFieldDoc As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so the control can raise these without
    ''' checking whether a host has subscribed. Handlers run synchronously on the raising thread, in
    ''' subscription order, before RaiseEvent returns.
    ''' </summary>
    Public Event LayerAdded As LayerAddedEventHandler
    Public Event LayerRemoved As LayerRemovedEventHandler
    Public Event SelectedItemChanged As SelectedItemChangedEventHandler
    Public Event CreateGridFromPolygons As CreateGridFromPolygonsEventHandler
    Public Event CreateGridFromPoints As CreateGridFromPointsEventHandler

    Dim flds As Collection
    Dim SHPType As Integer 'VB6 Shape type enum, does not match Ogr enums
    Dim LineCol As Integer, FillCol As Integer, FillStyle As Integer, LineWidth As Integer
    Dim _GridEnabled As Boolean
    Dim SelItemLaySource As Structures.LayerSource
    ''' <summary>
    ''' These strings start as Nothing until assigned. VB's = operator treats Nothing as equal to
    ''' "", but calling String members such as Length or EndsWith on an unassigned path throws
    ''' NullReferenceException.
    ''' </summary>
    Dim _TreeStartPath As String, _GeneralDataPath As String, _AppendedDataPath As String
    Dim _SelItemPath As String 'path to node that was last selected
    ''' <summary>
    ''' Declared Const, so every comparison against it uses the same literal, and it cannot be
    ''' changed at run time.
    ''' </summary>
    Const DUMMY As String = "DUMMY"
    ''' <summary>
    ''' This holds a Structures.DrawObjectType value, separate from SHPType above, which uses its
    ''' own numbering. Converting between the two with a plain cast would mix the numberings.
    ''' </summary>
    Dim SelShpType As Structures.DrawObjectType
    Dim Clearing As Boolean, Loading As Boolean
    ''' <summary>
    ''' WithEvents here applies to both fields declared in this Dim, so Handles clauses on either
    ''' map control attach when the field is assigned and detach when it is reassigned or set to
    ''' Nothing. Splitting this line into two declarations must keep WithEvents on both.
    ''' </summary>
    Dim WithEvents _DestMapControl As MapDisplayControl, _SecondaryMap As MapDisplayControl
    Dim _webMapPlugin As WebMapPlugin
    Dim _wmsFile As String 'last WMS file loaded
    ''' <summary>
    ''' Same rule as the events above: it is raised without a subscriber check, and a host that
    ''' never attaches a handler gets no effect from the menu action that raises it.
    ''' </summary>
    Public Event OpenAgriImagis As OpenAgriImagisEventHandler

    ''' <summary>
    ''' Shared, so this can be called without an instance. user32 is not there under Mono, so the
    ''' one message the tree sends, WM_VSCROLL (&amp;H115), is done here: a wParam of 1 scrolls the
    ''' tree one line down and 0 one line up. The handle is IntPtr, so a Control.Handle value passes
    ''' without conversion.
    ''' </summary>
    Private Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Dim Tree As TreeView = TryCast(Control.FromHandle(hwnd), TreeView)
        If wMsg <> &H115 OrElse Tree Is Nothing OrElse Tree.TopNode Is Nothing Then Return 0
        Dim NewTop As TreeNode = If(wParam = 1, Tree.TopNode.NextVisibleNode, Tree.TopNode.PrevVisibleNode)
        If NewTop IsNot Nothing Then Tree.TopNode = NewTop
        Return 0
    End Function
End Class
