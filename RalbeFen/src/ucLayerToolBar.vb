' Partial half of a user control that keeps its component container, event-bound references to a
' layer-list dialog and a map display control, and a few flags. The constructor runs
' InitializeComponent, and disposal releases the container before the base control.
Option Explicit On
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucLayerToolBar
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ExtractBand1AndInvertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Dim WithEvents frmLaySel As DialogLayList
    Dim mShowExtractButtons As Boolean
    Dim WithEvents mDestMapControl As MapDisplayControl
    Dim _IsConsultantPackage As Boolean = False
    Dim Loading As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base control is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
