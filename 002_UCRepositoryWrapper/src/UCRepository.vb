<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UCRepository
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cMenu_Connect_RDP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMenu_Connect_SSMS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfilerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region "Declarations"
    ''' <summary>
    ''' This event uses the standard EventHandler signature, so subscribers receive the sender and
    ''' EventArgs only, with no group or server data.
    ''' </summary>
    Public Event AssignToGroupMenuEH As EventHandler

#Region "Backing Values"
#End Region


#Region "private vars"


    Private Background1Complete As Boolean
    Private Background2Complete As Boolean      ' Value set on completion of background workers 1, 2

    Private DTIsReady As Boolean    ' Value that determines if the DT is loaded and ready to view
    Private _UseDynamicFonts As Boolean

    ''' <summary>
    ''' WithEvents is required for any Handles clause on this collection's events. Removing it
    ''' breaks those handlers at compile time rather than leaving them silently unwired.
    ''' </summary>
    Private WithEvents _RepositoryItems As GalteZa.DLRepositoryCollection     ' store all repositories that were loaded

    Dim _DLCommon As GalteZa.Common.DLCommonFunctions

    Private _showLowerStats As Boolean

    ''' <summary> Store the main datatable for ALL repositories </summary>
    Dim DT As DataTable
    ''' <summary> Store the datatable for GROUPS for ALL repositories </summary>
    Dim DT_Groups As DataTable

#End Region

#End Region

    
    ''' <summary> Define Cross-Thread variables </summary>
    Private DT_ServersByVersion As DataTable
    Private DT_ServersByStatus As DataTable


    Private _NodeNavigator As Integer
    Private _ThemeColor1 As Color
    Private _ThemeColor2 As Color

    ''' <summary> Store all statuses for later usage </summary>
    Private WithEvents mAllServerStatus As GalteZa.SQLLibMultiplier

    ''' <summary>
    ''' This is a separate instance from mAllServerStatus, so the status results and the version
    ''' results each raise events on their own field.
    ''' </summary>
    Private WithEvents mAllServerVersions As GalteZa.SQLLibMultiplier


    ''' <summary>
    ''' Because this field is WithEvents, assigning a new form to it detaches the handlers from the
    ''' old form and attaches them to the new one. Setting it to Nothing detaches them entirely.
    ''' </summary>
    Private WithEvents ConfigForm As frmRepositoryConfigHost


    Dim FX As GalteZa.Effects.DLEffects
    Dim AnimationStyle As AnimationStyleEnum

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Dispose still runs if disposing the designer components
        ' throws, so the control's own handle and child controls are always released.
        Try
            ' The components container is touched only on an explicit Dispose call, never on the
            ' finalizer path. It can be Nothing when the designer created no components that need
            ' disposing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
