' A Windows Forms window class that declares its child controls and menus as WithEvents fields and
' keeps form-level state: a sorting column, a mouse-down point, several Boolean flags that start
' False, a temporary subfolder string, a hit list item, a selected tree node and a selected folder
' path. Construction builds the controls through InitializeComponent, and Dispose releases the
' component container before the base form disposes itself.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach through Handles clauses, and reassigning one of these
    ''' fields moves those handlers to the new control instance.
    ''' </summary>
    Friend WithEvents lblPercentage As Label
    Friend WithEvents tlpAcountsInfo As TableLayoutPanel
    Friend WithEvents lblAddImapAccount As LinkLabel
    Friend WithEvents Label1 As Label
    Friend WithEvents tlpBasketInfo As TableLayoutPanel
    Friend WithEvents lblBasketInfo As Label
    Friend WithEvents pAccountsInfo As Panel
    Friend WithEvents pFolderInfo As Panel
    Friend WithEvents panelFolder As Panel
    Friend WithEvents lblAddFiles As LinkLabel
    Friend WithEvents pBasketInfo As Panel
    Friend WithEvents lblSearchInfo As Label
    Friend WithEvents lblBasketStatus As ToolStripStatusLabel
    Friend WithEvents lblFolderStatus As ToolStripStatusLabel
    Friend WithEvents tlpNavigations As TableLayoutPanel
    Friend WithEvents cmdSimpleMode As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents lblNavigation As Label
    Friend WithEvents cmsEmails As ContextMenuStrip
    Friend WithEvents SaveAsPDFToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cmdClosePst As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents lblFilter As ToolStripStatusLabel
    Friend WithEvents cmsTree As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents cmsHeader As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents ResetColumnToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lblFolderName As CheckBox
    Friend WithEvents SaveCheckedEmailasAsPDFToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveCheckedEmailsAsPDFToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator

    ''' <summary>
    ''' Starts as Nothing, so any reader must allow for there being no current sort column.
    ''' </summary>
    Dim m_SortingColumn As ColumnHeader = Nothing

    Dim MouseDownPos As Point
    Dim blnFromInbox As Boolean = False

    Dim strTempSubFolder As String = ""

    ''' <summary>
    ''' Kept separate from blnCancel, so setting or clearing one flag leaves the other unchanged.
    ''' </summary>
    Private blnCancelLoading As Boolean = False
    Private hitItem As ListViewItem = Nothing

    Private blnFinishedLoading As Boolean = False

    Dim objSelectedNode As TreeNode
    Dim SelectedEmailFolderPath As String = ""
    Private blnCancel As Boolean = False

    ''' <summary>
    ''' Every control field above is Nothing until InitializeComponent assigns it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even when releasing the components throws.
        Try
            ' When disposing is False (the finalizer path), managed components are skipped, and
            ' components is Nothing when none were ever registered.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
